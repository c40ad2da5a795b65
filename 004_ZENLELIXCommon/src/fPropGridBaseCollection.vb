Public Class fPropGridBaseCollection : Inherits fFormBase
    Protected m_ResizeOK As Boolean
    Protected m_SelectedIndexOK As Boolean
    ' Declarations:
    Protected m_ArrayList As ArrayList 'Collection of items.
    Protected m_CurrentIndex As Integer 'Current index of command object in the collection.
    Protected m_TimerName As String             'Name of command object used by timer to set ListBox current selection.

    ' The following variables are used to chect to see if the collection object that is
    ' passed to this form is an accepted collection object type.
    ' Variables available in Forms and Classes:
    Protected m_CollectionNotRecognized As Boolean  'Is true if collection type is not recognized.
    Private m_CollectionBase As IBaseCollection 'Collection object to contain the items of interest.
    Protected m_CollectionItemType As String    'Type of command object currently in this collection.

    ''' <summary>
    ''' Index is the ListBox position and value is the collection index of the live item shown
    ''' there.
    ''' </summary>
    Protected m_Pointer() As Integer 'Pointer from the listbox order to the collection order.

    Protected m_PropertyName As String
    Protected m_Guid As String

#Region " Windows Form Designer generated code "
    Private Sub Me_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' This must be set before CenterForm and the explicit resize call, or the layout code
        ' exits without doing anything.
        Me.m_ResizeOK = True
        xForm.CenterForm(Me, False, True, True)
        Me.PropGridForm_Resize(Me, New System.EventArgs)

        ' Setup initial values for text items on the form:
        Me.InitializeTextItems()

        ' SetCollection must be called before the form loads. If it is not, m_CollectionBase is
        ' Nothing and the list cannot be built.
        If Me.m_CollectionNotRecognized Then
            xForm.DisableForm(Me, Me.cmdCancel)
            Exit Sub
        End If

        Me.SetListBoxDataSource()
        ' Enable ListBox Selected Index Changed events.
        Me.m_SelectedIndexOK = True
        Me.InitializeListBoxSelectedIndex()
    End Sub
#End Region

#Region " Form Control EventProcs "
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        xForm.DoFormOK(Me)
    End Sub

    Public Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        xForm.DoFormCancelled(Me)
    End Sub

    Private Sub PropGridForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Do nothing if form has not been initialized:
        If Not Me.m_ResizeOK Then Exit Sub

        ' Minimums are 626 x 360 at 96 DPI and scale with it. At a 1.5 scale the minimum width is
        ' 939. Setting Width here raises Resize again, and that nested pass sees the clamped size.
        If Me.Width < CInt(626 * xForm.dpi_ScaleX) Then
            Me.Width = 626 * xForm.dpi_ScaleX
        End If

        If Me.Height < CInt(360 * xForm.dpi_ScaleY) Then
            Me.Height = 360 * xForm.dpi_ScaleY
        End If

        ' Set the width and height of all of the components:
        GroupBox1.Width = Me.Width - CInt(28 * xForm.dpi_ScaleX)
        GroupBox3.Width = GroupBox1.Width - CInt(268 * xForm.dpi_ScaleX)
        PropertyGrid1.Width = GroupBox3.Width - CInt(28 * xForm.dpi_ScaleX)

        ' Centers the two buttons 20 units either side of the middle. At scale 1, a width of 330
        ' gives 165 - 20 - 131 = 14 and 185, which match the designer positions.
        cmdResetChanges.Left = (GroupBox3.Width / 2) - (20 * xForm.dpi_ScaleX) - cmdResetChanges.Width
        cmdResetDefaults.Left = (GroupBox3.Width / 2) + (20 * xForm.dpi_ScaleX)

        GroupBox1.Height = Me.Height - CInt(48 * xForm.dpi_ScaleY)
        GroupBox2.Height = GroupBox1.Height - CInt(83 * xForm.dpi_ScaleY)
        GroupBox3.Height = GroupBox2.Height
        ListBox1.Height = GroupBox2.Height - CInt(117 * xForm.dpi_ScaleY)

        ' Set the TOP of all components:
        cmdAddNew.Top = GroupBox2.Height - CInt(85 * xForm.dpi_ScaleY)
        cmdAddCopy.Top = cmdAddNew.Top + CInt(25 * xForm.dpi_ScaleY)
        cmdDelete.Top = cmdAddCopy.Top + CInt(25 * xForm.dpi_ScaleY)

        PropertyGrid1.Height = GroupBox3.Height - CInt(65 * xForm.dpi_ScaleY)
        cmdResetChanges.Top = cmdDelete.Top
        cmdResetDefaults.Top = cmdDelete.Top

        cmdOK.Top = GroupBox1.Height - CInt(47 * xForm.dpi_ScaleY)
        cmdCancel.Top = cmdOK.Top

        ' At scale 1 a form width of 626 gives GroupBox1 a width of 598, so OK sits at 299 - 20 -
        ' 66 = 213 and Cancel at 319, which match the designer.
        cmdOK.Left = (GroupBox1.Width / 2) - (20 * xForm.dpi_ScaleX) - cmdOK.Width
        cmdCancel.Left = (GroupBox1.Width / 2) + (20 * xForm.dpi_ScaleX)
    End Sub

    Protected Overridable Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Do nothing if initializing:
        If Not Me.m_SelectedIndexOK Then Exit Sub

        Dim i As Integer

        ' Set the property grid to display the correct PropertyGridCommand object:
        If ListBox1.SelectedIndex = -1 Then
            ' Set the PropertyGrid to display nothing if there is nothing selected in the ListBox:
            PropertyGrid1.SelectedObject = Nothing
            ' Shows "Item:  None" when nothing is selected.
            GroupBox3.Text = "Item:" & System.String.Empty & Space(2) & "None"
        Else
            ' Get the command index in the master ArrayList of commands and set the 
            ' Property Grid to point to the correct pointer object:
            i = Me.GetCollectionIndex
            If i >= 0 Then
                PropertyGrid1.SelectedObject = m_CollectionBase(i)

                ' Save the currently selected command in case the user wants to revert back to it:
                m_CurrentObject = m_CollectionBase(i).Clone

                ' Detach the change handler of the previously shown item:
                Try
                    RemoveHandler PropertyGrid1.PropertyValueChanged, AddressOf m_CollectionBase(m_CurrentIndex).PropertyValueChanged
                Catch ex As Exception
                    ' Do nothing...
                End Try

                ' Set Index to current entry saved for setting ListBox1 selected value:
                m_CurrentIndex = i

                ' Show the properties inside the group box (typically the index of the current property)
                GroupBox3.Text = "Item:" & System.String.Empty & Space(2) & Strings.Left(CStr(ListBox1.Items.Item(ListBox1.SelectedIndex)), 20)

                ' The following allows you to capture when the properties change in PropertyGrid1:
                Try
                    AddHandler PropertyGrid1.PropertyValueChanged, AddressOf m_CollectionBase(i).PropertyValueChanged
                Catch ex As Exception
                    ' Do nothing...
                End Try

                Try
                    m_CollectionBase(i).SetAttributesForPropertyGrid(System.String.Empty)
                    PropertyGrid1.Refresh()
                Catch ex As Exception
                    ' Do nothing...
                End Try
            End If
            PropertyGrid1.SelectedObject = m_CollectionBase(i)
        End If

        ' Set the reset to default values, selected button to on Reset Current Commands.  
        ' This is actually used to turn off the Reset Current Commands button so it is not 
        ' possible to reset the changes:
        cmdResetChanges.Enabled = False
    End Sub

    Protected Overridable Sub cmdAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddNew.Click
        Dim cmd As cModelBase 'Declare a temporary cmd variable.
        Dim i As Integer 'Declare a cmd variable for used as a collection index.

        ' Add a command to the collection:
        cmd = cObjectFactory.NewModelObject(m_CollectionItemType)
        cmd.Alive = True
        m_CollectionBase.Add(cmd)
        ' Also add command to the arraylist:
        m_ArrayList.Add(m_CollectionBase(m_CollectionBase.Count - 1))

        ' Add new collection item to m_Pointer array and reset ListBox1 values.
        SetListBoxDataSource()
        ' Select the ListBox item that matches the newly added item in the collection:
        For i = ListBox1.Items.Count - 1 To 0 Step -1
            ' Matching is on display text, so when several items share the same ToString text, the
            ' last of them, which is the new item, is selected.
            If ListBox1.Items(i).ToString = m_CollectionBase(m_CollectionBase.Count - 1).ToString Then
                ListBox1.SelectedIndex = i
                Exit For
            End If
        Next i
        ' Count includes items that are not Alive, so this runs only when the collection was empty
        ' before the add.
        If m_CollectionBase.Count = 1 Then ListBox1_SelectedIndexChanged(New Object(), New System.EventArgs)
    End Sub

    Protected Overridable Sub cmdAddCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddCopy.Click
        Dim i As Integer  'Declare a variable for the index of the cmd object to be copied.
        Dim cmd As cModelBase 'Declare a temporary cmd variable.

        ' Copy the selected cmd object:
        i = GetCollectionIndex()
        If i < 0 Then Exit Sub

        ' Add a clone of the selected item to the collection. The source is listed, so it is
        ' Alive, and the clone shows up as the last list entry; a named collection's Add gives it
        ' a default name when the source's name is taken.
        cmd = m_CollectionBase(i).Clone
        m_CollectionBase.Add(cmd)
        ' Also add cmd to the arraylist:
        m_ArrayList.Add(m_CollectionBase(m_CollectionBase.Count - 1))

        ' Add new collection item to m_Pointer array and reset ListBox1 values.
        SetListBoxDataSource()
        ' Select first item added from bottom:
        ListBox1.SelectedIndex = ListBox1.Items.Count - 1

    End Sub

    Protected Overridable Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim SavedIndex As Integer
        Dim DeleteIndex As Integer

        ' Change the cmd status in the collection and arraylist to not alive and
        ' remove the cmd from the List Box, then change the selected index to the next
        ' entry in the list box:

        SavedIndex = ListBox1.SelectedIndex
        DeleteIndex = GetCollectionIndex()

        If DeleteIndex >= 0 Then
            ' Change the cmd status to not alive:
            m_CollectionBase(DeleteIndex).Alive = False

            ' Update the collection and ListBox1 values.
            SetListBoxDataSource()
            If ListBox1.Items.Count > 0 Then
                ' Make sure the selected index is not greater 
                ' than the maximum list box value:
                If SavedIndex > ListBox1.Items.Count - 1 Then
                    ' Deleting the last entry selects the new last one. Example: three entries,
                    ' delete index 2, and index 1 is selected.
                    SavedIndex = ListBox1.Items.Count - 1
                End If
                ' Changing the selected index will fire ListBox1_SelectedIndexChanged():
                ListBox1.SelectedIndex = SavedIndex
            Else
                ' Set the PropertyGrid to display nothing if there are no items in the collection:
                PropertyGrid1.SelectedObject = Nothing
            End If
        End If
    End Sub

    Protected Overridable Sub cmdResetChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetChanges.Click
        Dim i As Integer 'Declare a variable for the index of the Pointer object.

        ' Dont let anything happen for the first command object (this should never be returned from the 
        ' grid (m_CollectionBase(0).  The Identity property of this object never changes...

        i = GetCollectionIndex()
        If i > 0 Then
            m_CollectionBase(i).Initialize()
            ' m_CurrentObject is cloned rather than assigned, so it stays untouched and the reset
            ' can be repeated.
            m_CollectionBase(i) = m_CurrentObject.Clone
            PropertyGrid1.SelectedObject = m_CollectionBase(i)
            m_CollectionBase(i).SetAttributesForPropertyGrid(System.String.Empty)
            PropertyGrid1.Refresh()
        End If
    End Sub

    Protected Overridable Sub cmdResetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetDefaults.Click
        Dim i As Integer 'Declare a variable for the index of the Pointer object.

        ' Dont let anything happen for the first command object (this should never be returned from the 
        ' grid (m_CollectionBase(0).  The Identity property of this object never changes...

        i = GetCollectionIndex()
        If i > 0 Then
            m_CollectionBase(i).Initialize()
            ' Alive is set again after Initialize so the item stays listed, whatever Initialize
            ' leaves in Alive.
            m_CollectionBase(i).Alive = True
            PropertyGrid1.SelectedObject = m_CollectionBase(i)
            m_CollectionBase(i).SetAttributesForPropertyGrid(System.String.Empty)
            PropertyGrid1.Refresh()
        End If
    End Sub

    ' This is called to change the ListBox1 value when a collection object is added or deleted 
    ' from the PropertyGrid1.
    Protected Overridable Sub SetListBoxDataSource()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' Add or delete an item from the ListBox to reflect the change made in the
        '  PropertyCollection object:
        ' If the command is added:
        m_ArrayList = New ArrayList
        For i = 0 To m_CollectionBase.Count - 1
            m_ArrayList.Add(m_CollectionBase(i))
        Next i
        ' Starting at -1 puts the first live item in slot 0, so a slot number always equals its
        ' ListBox position.
        j = -1
        ' m_Pointer is sized for every item, but only the first ListBox1.Items.Count slots are
        ' filled; later slots stay 0. Example: four items with item 1 not Alive gives a list of
        ' three and m_Pointer = {0, 2, 3, 0}.
        ReDim m_Pointer(m_ArrayList.Count - 1)
        ListBox1.Items.Clear()
        For i = 0 To m_ArrayList.Count - 1
            ' Deleted items are never removed from the collection, only skipped here, so
            ' collection indexes stay stable while the form is open.
            If m_CollectionBase.Item(i).Alive = True Then
                ListBox1.Items.Add(m_CollectionBase.Item(i).ToString)
                j = j + 1
                m_Pointer(j) = i
            End If
        Next i
    End Sub

    ' This sub sets all of the collection specific variables that would not normally be used in 
    ' a class.
    Public Overridable Sub SetCollection(ByVal MyCollection As Object, _
                                         ByVal Guid As String, ByVal PropertyName As String)

        m_Guid = Guid
        m_PropertyName = PropertyName

        ' Store the CollectionBase object for use within this form and verify that it is a known
        ' type of collection object:
        m_CollectionNotRecognized = False
        ' Any object that does not implement IBaseCollection leaves m_CollectionBase as Nothing,
        ' and the form is disabled on load.
        m_CollectionBase = TryCast(MyCollection, IBaseCollection)
        If m_CollectionBase Is Nothing Then
            m_CollectionNotRecognized = True
        Else
            m_CollectionItemType = m_CollectionBase.ItemType
        End If
    End Sub

    ' This is called to set initial values for miscellaneous text for this PropertyCollection object. 
    Protected Overridable Sub InitializeTextItems()
        GroupBox2.Text = "List of Items"
        cmdAddNew.Text = "Add New Item"
        cmdAddCopy.Text = "Add Copy of Item"
        cmdDelete.Text = "Delete Item"
    End Sub

    ' This is called to set the current selected index of the ListBox.
    Protected Overridable Sub InitializeListBoxSelectedIndex()
        If ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
        End If
    End Sub

    ' This needs to be called to update the list box if the value in the property grid is changed.
    Protected Overridable Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        Dim SavedIndex As Integer
        Dim Parent As cModelBase
        Dim cmd As cModelBase

        ' Save the container of the object for the upcoming RefreshLinksToCollection, as RefreshLinksToCollection will
        ' clear the container links.  This allows the remaining Links to function properly, especially for collections
        ' and lookup tables.
        Parent = m_CurrentObject.Container

        cmd = m_CurrentObject.Clone
        SavedIndex = ListBox1.SelectedIndex
        ' The list is rebuilt because an edited property can change the item's ToString text shown
        ' in the list.
        SetListBoxDataSource()

        ' Reset the SelectedIndex:
        ListBox1.SelectedIndex = SavedIndex
        ' Rebuilding the list and setting SelectedIndex both fire ListBox1_SelectedIndexChanged,
        ' which replaces m_CurrentObject with a clone of the edited item. Restoring the clone
        ' taken beforehand keeps the pre-edit values for Reset Current Changes.
        m_CurrentObject = cmd.Clone

        ' Restore the container of the object for the upcoming RefreshLinksToCollection, otherwise the fields
        ' with Lookup Tables will not properly refresh.
        m_CurrentObject.Container = Parent

    End Sub

    ' This is used to set the selected index value back to default after it has been moved.
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disable Timer so it does not continue to execute:
        Timer1.Enabled = False
        ' Restore the currect selected index to the Selected Index value:
        ListBox1.SelectedValue = m_TimerName
    End Sub

    ' Get the colleciton index based on the selected index.
    Protected Overridable Function GetCollectionIndex() As Integer
        ' Translates a ListBox position into a collection index through m_Pointer; it is valid
        ' only after SetListBoxDataSource has run for the current collection.
        If ListBox1.SelectedIndex >= 0 Then
            Return Me.m_Pointer(ListBox1.SelectedIndex)
        End If
        Return -1
    End Function
#End Region

#Region " Public Property Accessors "
    Public ReadOnly Property PropertyName() As String
        Get
            Return m_PropertyName
        End Get
    End Property
    Public ReadOnly Property Guid() As String
        Get
            Return m_Guid
        End Get
    End Property
#End Region
End Class
