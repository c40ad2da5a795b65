Imports ZENLELIX.Common
Imports ZENLELIX.Common.xGlobal

Namespace Global.ZENLELIX
''' <summary>
''' Handle saving and deleting named items
''' </summary>
Friend Class fNamedItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts at 1, so an unset m_NamedItemType of 0 matches no case and the form lists nothing and
    ''' changes nothing.
    ''' </summary>
    Enum NamedItemFormType
        DisplayUnitsSets = 1
    End Enum

#Region "Local variables"
    Private m_NamedItemType As NamedItemFormType 'set by caller
    Private m_SavedDisplayUnitSets As Common.cDisplayUnitSetCollection
#End Region

    ''' <summary>
    '''  Intercept Windows messages to route the system Close command to our Cancel button.
    ''' </summary>
    ''' <param name="m"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first, and then a system close is routed to Cancel so that the
        ' snapshot taken at load is restored rather than the edits kept.
        MyBase.WndProc(m)
        '
        ' Was the form closed from the system menu or the title bar?
        '
        Const WM_SYSCOMMAND As Integer = 274
        Const SC_CLOSE As Integer = 61536 '&HF060&
        If (m.Msg = WM_SYSCOMMAND) And ((m.WParam.ToInt32 And &HFFF0) = SC_CLOSE) AndAlso (Me.CancelButton IsNot Nothing) Then
            Me.CancelButton.PerformClick()
        End If
    End Sub

    Private Sub Me_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim set_index As Integer
        '
        ' Center the form
        '
        Common.xForm.CenterForm(Me, False, True, True)
        lstNamedItems.Items.Clear()
        Select Case m_NamedItemType
            Case NamedItemFormType.DisplayUnitsSets
                ' The snapshot must be taken before any button can edit the live collection,
                ' because Cancel puts it back.
                m_SavedDisplayUnitSets = CType(xApplication.ObjectModel.DisplayUnitSets.Clone, Common.cDisplayUnitSetCollection)
                '
                Me.Text = "Display Units Sets"                      'title of form
                Me.GroupBox2.Text = "Display Units Set List"                'name of listbox
                Me.cmdOpt1.Text = "Save Display Units Set With New Name..."
                Me.cmdOpt2.Text = "Overwrite Existing Display Units Set"
                Me.cmdOpt3.Text = "Change Existing Display Units Set Name"
                Me.cmdOpt4.Text = "Delete Existing Display Units Set"
                With xApplication.ObjectModel.DisplayUnitSets
                    For set_index = 0 To .Count - 1
                        ' Deleted sets stay in the collection with Alive = False, so only live
                        ' ones are listed.
                        If .Item(set_index).Alive Then
                            lstNamedItems.Items.Add(.Item(set_index).Name)
                        End If
                    Next
                End With
        End Select
        '
        ' Set the enable status for the Overwrite, Rename and Delete buttons
        '
        If lstNamedItems.Items.Count = 0 Then
            cmdOpt2.Enabled = False
            cmdOpt3.Enabled = False
            cmdOpt4.Enabled = False
        End If
        '
        ' Display the first item
        '
        If lstNamedItems.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, which enables the Overwrite,
            ' Rename and Delete buttons.
            lstNamedItems.SelectedIndex = 0
        End If
    End Sub
    '
    ' Save the changes (and finish)
    '
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Select Case m_NamedItemType
            Case NamedItemFormType.DisplayUnitsSets
                ' Dropping the snapshot leaves the live collection as edited.
                m_SavedDisplayUnitSets = Nothing
        End Select

        Common.xForm.DoFormOK(Me)
    End Sub
    '
    ' Cancel the changes (and finish)
    '
    Public Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Select Case m_NamedItemType
            Case NamedItemFormType.DisplayUnitsSets
                ' Rename, overwrite and delete all change the live collection in place, so
                ' replacing the whole collection undoes every one of them.
                xApplication.ObjectModel.DisplayUnitSets = CType(m_SavedDisplayUnitSets.Clone, Common.cDisplayUnitSetCollection)
                m_SavedDisplayUnitSets = Nothing

        End Select

        Common.xForm.DoFormCancelled(Me)
    End Sub
    '
    ' Selected list box item changed
    '
    Private Sub lstNamedItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNamedItems.SelectedIndexChanged

        ' Enable the buttons
        '
        cmdOpt2.Enabled = True
        ' This is also how those buttons come back on after the first new name is saved into an
        ' empty list.
        cmdOpt3.Enabled = True
        cmdOpt4.Enabled = True
    End Sub

    ''' <summary>
    '''  Do the named item action (Rename, Delete, etc.) and update the display
    ''' </summary>
    ''' <param name="sender">The option button (Save, Delete, etc.)</param>
    ''' <param name="e">ignored</param>
    ''' <remarks></remarks>
    Private Sub cmdOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpt2.Click, cmdOpt1.Click, cmdOpt3.Click, cmdOpt4.Click
        Dim ii As Integer
        Dim prompt As String
        Dim item_index As Integer
        '
        If sender.Equals(cmdOpt1) Then      '=== save with a new name ===
            ' An empty or cancelled InputBox gives "" and ends the action.
            prompt = Trim(InputBox("Input new name.", , ""))
            If prompt = "" Then Exit Sub
            If Not NewNameIsUnique(prompt) Then Exit Sub
            '
            Select Case m_NamedItemType
                Case NamedItemFormType.DisplayUnitsSets
                    xApplication.ObjectModel.SaveCurrentDisplayUnitSet(prompt, -1)
                    ' The list is Sorted, so Add returns the sorted position (not the end), and
                    ' that position is what gets selected.
                    item_index = lstNamedItems.Items.Add(prompt)
                    lstNamedItems.SelectedIndex = item_index
            End Select

        ElseIf sender.Equals(cmdOpt2) Then  '=== save over an existing name ===
            ii = GetSelectedItemIndex()
            If ii < 0 Then Exit Sub
            '
            Select Case m_NamedItemType
                Case NamedItemFormType.DisplayUnitsSets
                    xApplication.ObjectModel.SaveCurrentDisplayUnitSet(lstNamedItems.SelectedItem, ii)

            End Select

        ElseIf sender.Equals(cmdOpt3) Then  '=== rename an existing name ===
            ii = GetSelectedItemIndex()
            If ii < 0 Then Exit Sub
            prompt = "Existing name is" & Space(1) & CStr(lstNamedItems.SelectedItem) & "." & vbCrLf & vbCrLf
            prompt = prompt & "Input new name."
            '
            ' Make sure the new name doesn't exist
            '
            prompt = Trim(InputBox(prompt, , ""))
            If prompt = "" Then Exit Sub
            ' Passing ii excludes the set being renamed, so its own current name is not counted as
            ' a duplicate.
            If Not NewNameIsUnique(prompt, ii) Then Exit Sub
            '
            Select Case m_NamedItemType
                Case NamedItemFormType.DisplayUnitsSets
                    xApplication.ObjectModel.DisplayUnitSets.Item(ii).Name = prompt
                    ' Removing and re-adding the entry lets the sorted list place the new name
                    ' correctly.
                    lstNamedItems.Items.RemoveAt(lstNamedItems.SelectedIndex)
                    item_index = lstNamedItems.Items.Add(prompt)
                    lstNamedItems.SelectedIndex = item_index

            End Select
        ElseIf sender.Equals(cmdOpt4) Then  '=== delete an existing name ===
            prompt = "OK to delete" & Space(1) & CStr(lstNamedItems.SelectedItem) & "?"
            If PgmMsgBox(prompt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "", False) <> MsgBoxResult.Yes Then Exit Sub
            Select Case m_NamedItemType
                Case NamedItemFormType.DisplayUnitsSets
                    ii = GetSelectedItemIndex()
                    If ii < 0 Then Exit Sub
                    ' The set is flagged rather than removed, so its collection index stays the
                    ' same.
                    xApplication.ObjectModel.DisplayUnitSets.Item(ii).Alive = False
                    lstNamedItems.Items.RemoveAt(lstNamedItems.SelectedIndex)

            End Select
        End If
    End Sub

    ''' <summary>
    '''  Validate that the new name does not already exist
    ''' </summary>
    ''' <param name="NewName">the new name</param>
    ''' <param name="ExcludedIndex">if >=0 then Name is coming from a rename of an item, so ignore the existing(old) Name</param>
    ''' <returns>True if is OK to use the new name</returns>
    ''' <remarks>Duplicate names are not permitted. Display an error message if a duplicate is entered.</remarks>
    Private Function NewNameIsUnique(ByVal NewName As String, Optional ByVal ExcludedIndex As Integer = -1) As Boolean
        Dim Failed As Boolean = False

        Select Case m_NamedItemType
            Case NamedItemFormType.DisplayUnitsSets
                If xApplication.ObjectModel.DisplayUnitSets.IsDuplicateName(NewName, ExcludedIndex, False) Then Failed = True

        End Select

        If Failed Then
            PgmMsgBox(NewName & Space(1) & "is a duplicate name! Please use a different name.", MsgBoxStyle.Exclamation, "", False)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    '''  Find the index to the named item in the collection
    ''' </summary>
    ''' <returns>The index or -1 if invalid</returns>
    ''' <remarks>The listbox returns the text, but we need the index</remarks>
    Private Function GetSelectedItemIndex() As Integer
        ' CStr of no selection gives "". The lookup goes by name because the list is sorted and
        ' leaves out dead sets, so list positions do not match collection indexes.
        Dim SelectedName As String = CStr(lstNamedItems.SelectedItem)

        Select Case m_NamedItemType
            Case NamedItemFormType.DisplayUnitsSets
                Return xApplication.ObjectModel.DisplayUnitSets.GetIndex(SelectedName)

        End Select

        ' Callers treat any negative result as "nothing to act on" and exit.
        Return -1

    End Function

    ''' <summary>
    ''' Must be called before the form loads, because Me_Load reads the type to fill the list and
    ''' take the snapshot.
    ''' </summary>
    Public Sub SetNamedItemType(ByVal NamedItemType As NamedItemFormType)
        m_NamedItemType = NamedItemType

    End Sub

End Class
End Namespace
