' A base dialog that gathers the edits made on it into one undo step, turns the window's close
' command into a Cancel click, and routes key presses and text-box validation through shared xForm
' helpers. The undo group is created lazily on first use. A top-level form starts the model's next
' undo. A child form builds its own group, which OK merges into the parent's group and Cancel
' undoes directly.
#Region " Namespaces "

#End Region 'Namespaces

Public Class fFormBase

#Region " Member Variables "

    ''' <summary>
    ''' Stays Nothing until the UndoGroup property is first read. Both Check methods treat Nothing
    ''' as no edits to commit or roll back.
    ''' </summary>
    Private m_UndoGroup As cUndoGroup
    Private m_Parent As fFormBase
    ''' <summary>
    ''' Labels a top-level form's undo step. The Load handler clears it, so a subclass should set it
    ''' after that handler has run.
    ''' </summary>
    Protected m_UndoText As String
    Protected m_CurrentObject As cModelBase
    Protected SkipEvent As Boolean
    Protected CurrentTextBoxValue As String
    Protected CurrentTextBox As TextBox
    Protected ValidationWasSuccessful As Boolean
    Protected SkipValidated As Boolean

#End Region 'Member Variables


#Region " API Calls "

#End Region 'API calls


#Region " Constructors "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Parent = Nothing
        m_UndoGroup = Nothing
        m_UndoText = ""
        m_CurrentObject = Nothing
        SkipEvent = False
        CurrentTextBoxValue = ""
        CurrentTextBox = Nothing
        ValidationWasSuccessful = False
        SkipValidated = False

    End Sub 'New


#End Region 'Constructors


#Region " Overrides "

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_CLOSE As Integer = &HF060
        ' The low four bits of wParam are masked off, so &HF062 still matches SC_CLOSE. Without a
        ' CancelButton the message is swallowed and the form stays open.
        If (m.Msg = WM_SYSCOMMAND) And ((m.WParam.ToInt32 And &HFFF0) = SC_CLOSE) Then
            If Not (Me.CancelButton Is Nothing) Then
                Me.CancelButton.PerformClick()
            End If
        Else
            MyBase.WndProc(m)
        End If
    End Sub

#End Region 'Overrides


#Region " Properties "
    Public Property Parent() As fFormBase
        Get
            Return m_Parent
        End Get
        Set(ByVal Value As fFormBase)
            m_Parent = Value
        End Set
    End Property

    Protected ReadOnly Property Model() As cStructuralModel
        Get
            Return xApplication.ObjectModel
        End Get
    End Property

    Protected ReadOnly Property UndoGroup() As cUndoGroup
        Get
            If m_UndoGroup Is Nothing Then
                If m_UndoText = "" Then m_UndoText = "Undo"
                If m_Parent Is Nothing Then
                    m_UndoGroup = xApplication.ObjectModel.StartNextUndo(m_UndoText)
                Else
                    m_UndoGroup = New cUndoGroup("Child Form Undo")
                End If
            End If
            Return m_UndoGroup
        End Get
    End Property

    ''' <summary>
    ''' Returns a lambda, so the undo group is created only when the delegate is invoked, not when
    ''' it is handed out.
    ''' </summary>
    Protected ReadOnly Property UndoGroupDelegate() As System.Func(Of cUndoGroup)
        Get
            Return Function() UndoGroup
        End Get
    End Property

#End Region 'Properties


#Region " Methods - Public - Alphabetize This "
    Protected Sub CheckUndoForCancel()

        If Not m_UndoGroup Is Nothing Then
            If m_Parent Is Nothing Then
                Model.UndoForm()
            Else
                m_UndoGroup.Undo()
            End If
        End If

    End Sub

    Protected Sub CheckUndoForOK()

        If Not m_UndoGroup Is Nothing Then
            If Not m_Parent Is Nothing Then
                ' Reading the parent's UndoGroup may create the parent's group, so the child's
                ' changes end up nested under it.
                m_Parent.UndoGroup.Add(m_UndoGroup)
            End If
        End If

    End Sub

#End Region 'Methods - Public - Alphabetize This


#Region " Event Handlers "
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_UndoGroup = Nothing
        m_UndoText = ""
        m_CurrentObject = Nothing
    End Sub

    Private Sub Me_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        xForm.ClearListBoxEditorData(Me.Name, "")
    End Sub

    Private Sub Me_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.HelpButtonClicked
        ' Cancels the default help-cursor mode and sends F1, so help opens through the usual key
        ' path.
        e.Cancel = True
        System.Windows.Forms.SendKeys.Send("{f1}")
    End Sub
    Private Sub Me_KeyPress(ByVal EventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        xForm.Form_KeyPress(Me, CurrentTextBox, CurrentTextBoxValue, ValidationWasSuccessful, e, AddressOf TextBox_DoubleClick, AddressOf TextBox_Validating, AddressOf TextBox_Validated)
    End Sub
#End Region 'Event Handlers


#Region " Methods - Empty Virtual "
    Public Overridable Sub TextBox_DoubleClick(ByVal EventSender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Public Overridable Sub TextBox_Validating(ByVal EventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub
    Public Overridable Sub TextBox_Validated(ByVal EventSender As System.Object, ByVal e As System.EventArgs)

    End Sub
#End Region 'Methods - Empty Virtual
End Class
