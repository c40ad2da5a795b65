Option Strict On
Option Explicit On

''' <summary>
''' Connects a form's F1 help to a topic of the help file named in HelpFile. No help file ships
''' with the library; while HelpFile is empty no help is shown.
''' </summary>
Public Module xHelp

    Public Property HelpFile As String = ""

    Public Sub SetHelp(ByVal MyForm As Form, ByVal MyHelpProvider As HelpProvider, ByVal TopicId As Integer)
        MyHelpProvider.HelpNamespace = HelpFile
        MyHelpProvider.SetHelpNavigator(MyForm, HelpNavigator.TopicId)
        MyHelpProvider.SetHelpKeyword(MyForm, CStr(TopicId))
        MyHelpProvider.SetShowHelp(MyForm, HelpFile <> "")
    End Sub

End Module
