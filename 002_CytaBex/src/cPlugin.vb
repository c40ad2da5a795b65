''' <summary>
''' Is the COM-visible plugin entry point that the SAP2000 host calls. Info gives the about text.
''' Main stores the host's model and plugin objects and opens the data form, passing this instance
''' so that the form can reach them through the two read-only properties. If startup fails, Main
''' calls Finish on the host plugin.
''' </summary>
<ComClass(cPlugin.ClassId, cPlugin.InterfaceId, cPlugin.EventsId)> _
Public Class cPlugin

    ''' <summary>
    ''' These fixed GUIDs give the COM class, interface and events their identity for registration.
    ''' </summary>
    Public Const ClassId As String = "DC81B3CE-B4F9-42ad-9850-81E611073441"
    Public Const InterfaceId As String = "55679FA9-DEF7-4abd-8168-631F877ACBDE"
    Public Const EventsId As String = "0C860467-F997-4022-8C62-D7A2F58C25EB"

    Private my_sapModel As SAP2000v16.cSapModel
    Private my_sapPlugIn As SAP2000v16.cSapPlugin

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property sapModel() As SAP2000v16.cSapModel
        Get
            sapModel = my_sapModel
        End Get
    End Property

    Public ReadOnly Property saplugIn() As SAP2000v16.cSapPlugin
        Get
            saplugIn = my_sapPlugIn
        End Get
    End Property

    Public Function Info(ByRef Text As String) As Integer
        Text = "CytaBex v1.0.0. " & System.Environment.NewLine & _
            "Copyright (C) LormeRo, Inc., 2011" & System.Environment.NewLine & System.Environment.NewLine & _
            "This tool determines optimal scale factors for applied loads to " & _
            "achieve specified force and displacement goals."

        ' Returns 0 and passes the text back through the ByRef argument.
        Info = 0
    End Function

    Public Sub Main(ByRef SapModel As SAP2000v16.cSapModel, ByRef ISapPlugin As SAP2000v16.cSapPlugin)
        Try
            ' The plugin reference is stored before the null check so that Finish can be called on
            ' it.
            my_sapPlugIn = ISapPlugin
            my_sapModel = SapModel

            If my_sapModel Is Nothing Then
                ' A missing model ends the plugin at once with a nonzero code.
                my_sapPlugIn.Finish(230893416)
                Exit Sub
            End If

            Dim myForm As New LoadOptimizationDataForm(Me)
            ' The form is shown modeless and the method returns, so it does not call Finish on
            ' this path.
            myForm.Show()
            Exit Sub
        Catch ex As Exception
            Dim errorMessage As String = "An error occurred while starting CytaBex." & System.Environment.NewLine
            errorMessage = errorMessage & "Error Message: " & ex.Message
            MsgBox(errorMessage)

            my_sapPlugIn.Finish(0)
        End Try
    End Sub

End Class
