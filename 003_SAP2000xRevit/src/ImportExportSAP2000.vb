Imports SAP2000v16

<Microsoft.VisualBasic.ComClass(ImportExportSAP2000.ClassId, ImportExportSAP2000.InterfaceId, ImportExportSAP2000.EventsId)> _
Public Class ImportExportSAP2000

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "62fb1505-399a-4579-906d-8d5513257493"
    Public Const InterfaceId As String = "ad7098dd-aaec-423a-a370-85305cb690b5"
    Public Const EventsId As String = "773f2ea2-de26-4baa-a67b-e290bfbffd30"
#End Region

    Dim SapModel As cSapModel = Nothing

    Public Function ImportEXRFile(model As cSapModel) As Boolean
        Dim f As New ImportForm
        ' Set before ShowDialog, so the model is already in place when the form opens.
        f.mSapExchange.mSapModel = model
        f.ShowDialog()
        f.Dispose()
        ' Always returns True, whatever the dialog result; ShowDialog blocks until the form
        ' closes.
        Return True
    End Function

    Public Function ExportEXRFile(model As cSapModel) As Boolean
        Dim f As New ExportForm
        f.mSapExchange.mSapModel = model
        f.ShowDialog()
        f.Dispose()
        Return True
    End Function

End Class
