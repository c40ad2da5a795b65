''' <summary>
''' Lets the user pick one entry from a list and reports the value that goes with it through a
''' callback. Before the form is shown, the caller supplies parallel display-name and value arrays,
''' a callback through OnSelectionMade, and optionally a caption, sorting, a start location and an
''' initial value. Load fills the list, keeps the form on screen and preselects an item. OK matches
''' the selected text back to the arrays and invokes the callback with the matching value. Closing
''' from the title bar is routed through the Cancel button.
''' </summary>
Friend Class fSelectItem

    Inherits System.Windows.Forms.Form

    Public Delegate Sub SelectedDataDelegateHandler(ByVal SelectedItemValue As Object)

#Region "Class Members"

    Private m_SelectedData As SelectedDataDelegateHandler
    Private m_DisplayName() As String
    Private m_ItemValue() As Object
    ''' <summary>
    ''' This is the highest index valid in both arrays, so the shorter array decides how many items
    ''' appear.
    ''' </summary>
    Private m_ItemUBound As Integer
    Private m_InitialLocationSpecified As Boolean
    Private m_InitialLocationTop As Integer
    Private m_InitialLocationLeft As Integer
    Private m_InitialValueSpecified As Boolean
    Private m_InitialValue As String

#End Region

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' Closing from the title bar is handled as if Cancel was pressed.
        If m.Msg = xForm.WM_SYSCOMMAND And (m.WParam.ToInt32 And &HFFF0) = xForm.SC_CLOSE Then
            If Not Me.CancelButton Is Nothing Then Me.CancelButton.PerformClick()
        End If
    End Sub

    Private Sub Me_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim index As Integer
        Dim lindex As Integer
        Dim itemfound As Boolean

        CenterForm(Me, False, True, True)

        If m_InitialLocationSpecified Then
            'Make sure the initial location is within the visible screen area
            If m_InitialLocationTop < 0 Then m_InitialLocationTop = 0
            ' The form is clamped so it fits inside the working area. For example, with a working
            ' height of 800, a form height of 300 and a requested top of 650, the top becomes 500.
            If m_InitialLocationTop + Me.Height > My.Computer.Screen.WorkingArea.Height Then m_InitialLocationTop = My.Computer.Screen.WorkingArea.Height - Me.Height
            If m_InitialLocationLeft < 0 Then m_InitialLocationLeft = 0
            If m_InitialLocationLeft + Me.Width > My.Computer.Screen.WorkingArea.Width Then m_InitialLocationLeft = My.Computer.Screen.WorkingArea.Width - Me.Width
            'Set the location
            Me.Top = m_InitialLocationTop
            Me.Left = m_InitialLocationLeft
        End If

        For index = 0 To m_ItemUBound
            Me.lstItems.Items.Add(m_DisplayName(index))
        Next

        'Disable the OK Button if the LstItem is empty
        cmdOK.Enabled = (lstItems.Items.Count > 0)

        If lstItems.Items.Count > 0 Then
            itemfound = False
            If m_InitialValueSpecified Then
                For lindex = 0 To lstItems.Items.Count - 1
                    ' The comparison ignores case, and the first matching entry is selected.
                    If StrComp(CStr(lstItems.Items.Item(lindex)), m_InitialValue, CompareMethod.Text) = 0 Then
                        itemfound = True
                        lstItems.SelectedIndex = lindex
                        Exit For
                    End If
                Next
            End If
            ' The first item is selected when no initial value was given or no entry matched it.
            If Not itemfound Then lstItems.SelectedIndex = 0
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim index As Integer
        For index = 0 To m_ItemUBound
            ' Matching is done by text rather than by position because the list may be sorted, so
            ' list positions need not equal array positions. Names that differ only in case
            ' resolve to the first one. m_SelectedData must already be set through
            ' OnSelectionMade.
            If StrComp(CStr(lstItems.SelectedItem), m_DisplayName(index), CompareMethod.Text) = 0 Then
                m_SelectedData.Invoke(m_ItemValue(index))
                Exit For
            End If
        Next

        DoFormOK(Me)
    End Sub

    Public Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        DoFormCancelled(Me)
    End Sub

    Private Sub lstItems_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstItems.MouseDoubleClick
        ' Only a left double-click acts as OK, and only while OK is enabled, which means the list
        ' is not empty.
        If e.Button = MouseButtons.Left AndAlso cmdOK.Enabled Then
            cmdOK_Click(sender, New System.EventArgs)
        End If
    End Sub

    Public Sub OnSelectionMade(ByVal ClientMethod As SelectedDataDelegateHandler)
        m_SelectedData = ClientMethod
    End Sub

    Public Sub xSetFormCaption(ByVal Caption As String)
        Me.Text = Caption
    End Sub

    Public Sub xSetListBoxSorted(ByVal Sorted As Boolean)
        lstItems.Sorted = Sorted
    End Sub

    Public Sub ReferenceNameAndValueArrays(ByRef DisplayName As String(), ByRef ItemValue As Object())
        Dim uBound1 As Integer
        Dim uBound2 As Integer
        ' The arrays are assigned as references, not copied, and they set the item count.
        m_DisplayName = DisplayName
        m_ItemValue = ItemValue
        uBound1 = UBound(m_DisplayName)
        uBound2 = UBound(m_ItemValue)

        m_ItemUBound = Math.Min(uBound1, uBound2)
    End Sub

    Public Sub xSetInitialLocation(ByVal MyLeft As Integer, ByVal MyTop As Integer)
        m_InitialLocationSpecified = True
        m_InitialLocationTop = MyTop
        m_InitialLocationLeft = MyLeft
    End Sub

    Public Sub xSetInitialValue(ByVal InitialValue As String)
        m_InitialValue = InitialValue
        ' A value of only blanks does not count as an initial value. Once the flag is set, a later
        ' blank value does not clear it.
        If Trim(m_InitialValue) <> "" Then m_InitialValueSpecified = True
    End Sub

End Class
