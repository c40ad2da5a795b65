''' <summary>
''' Lets the user edit a named collection through a list box and a property grid, with the list
''' showing only items whose Alive flag is set, bound by Name. SetCollection must run first: it
''' stores the collection when it implements INamedCollection and flags it as not recognized
''' otherwise. GetCollectionIndex turns the selected name back into a collection index, and every
''' button handler works through it. Selecting an item shows the live item in the grid and keeps a
''' clone as a snapshot for Reset Changes. Delete only clears Alive, so collection indices stay
''' stable and SetListBoxDataSource rebuilds the visible list from scratch.
''' </summary>
Public Class fPropGridNamedCollection
	Inherits fPropGridBaseCollection

#Region "Class Members"

	''' <summary>
	''' Stays Nothing unless SetCollection receives a collection that implements INamedCollection.
	''' </summary>
	Private m_CollectionNamed As INamedCollection
	''' <summary>
	''' Holds the handler currently attached to the grid so it can be detached before the next
	''' item's handler is attached; otherwise earlier items would keep getting grid change events.
	''' </summary>
	Private m_GridHandler As System.Windows.Forms.PropertyValueChangedEventHandler

#End Region

	Protected Overrides Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' All work is skipped while m_SelectedIndexOK is false.
		If Not m_SelectedIndexOK Then Exit Sub

		If ListBox1.SelectedIndex = -1 Then
			PropertyGrid1.SelectedObject = Nothing
			GroupBox3.Text = "Property:" & Space(2) & "None"
		Else
			Dim index As Integer
			index = GetCollectionIndex()
			If index >= 0 Then
				PropertyGrid1.SelectedObject = m_CollectionNamed(index)
				' The grid edits the live item, while this clone is the snapshot that
				' cmdResetChanges_Click restores.
				m_CurrentObject = m_CollectionNamed(index).Clone
				m_CurrentIndex = index
				GroupBox3.Text = "Property:" & Space(2) & m_CollectionNamed(index).Name

				Try
					If m_GridHandler IsNot Nothing Then RemoveHandler PropertyGrid1.PropertyValueChanged, m_GridHandler
					m_GridHandler = AddressOf m_CollectionNamed(index).PropertyValueChanged
					AddHandler PropertyGrid1.PropertyValueChanged, m_GridHandler
				Catch ex As Exception
				End Try

				Try
					m_CollectionNamed(index).SetAttributesForPropertyGrid("")
					PropertyGrid1.Refresh()
				Catch ex As Exception
				End Try
			End If
		End If

		' Reset Changes is disabled after every selection, and nothing in this class enables it
		' again.
		cmdResetChanges.Enabled = False
	End Sub

	Protected Overrides Sub cmdAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim model As cModelNamed
		model = CType(cObjectFactory.NewModelObject(m_CollectionItemType), cModelNamed)

		model.Name = m_CollectionNamed.GetDefaultName("")
		model.Alive = True
		m_CollectionNamed.Add(model)

		' Add appends the item, so Count - 1 is the new item's index.
		m_ArrayList.Add(m_CollectionNamed.Item(m_CollectionNamed.Count - 1))
		SetListBoxDataSource()

		' Selecting by value works because ValueMember is Name, and GetDefaultName supplies the
		' new item's name.
		ListBox1.SelectedValue = model.Name
		' When this is the first visible item, the handler is called directly so the grid and the
		' snapshot get set for it.
		If m_ArrayList.Count = 1 Then ListBox1_SelectedIndexChanged(New Object, New System.EventArgs)
	End Sub

	Protected Overrides Sub cmdAddCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim model As cModelNamed
		Dim index As Integer

		index = GetCollectionIndex()

		If index >= 0 Then
			model = CType(m_CollectionNamed.Item(index).Clone, cModelNamed)
			model.Name = m_CollectionNamed.GetDefaultName("")
			m_CollectionNamed.Add(model)

			m_ArrayList.Add(m_CollectionNamed.Item(m_CollectionNamed.Count - 1))
			SetListBoxDataSource()

			ListBox1.SelectedValue = model.Name
		End If
	End Sub

	Protected Overrides Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim index As Integer
		Dim listindex As Integer

		listindex = ListBox1.SelectedIndex
		index = GetCollectionIndex()
		If index >= 0 Then
			' This is a soft delete: the item stays in the collection and only drops out of the
			' rebuilt list.
			m_CollectionNamed.Item(index).Alive = False
			SetListBoxDataSource()
			'Update the Listbox to reflect the item(s) were deleted
			If ListBox1.Items.Count > 0 Then
				' The selection stays at the same list position and is clamped to the new end. For
				' example, deleting position 2 of 3 items leaves 2 items, so the selection moves
				' to position 1.
				If listindex > ListBox1.Items.Count - 1 Then listindex = ListBox1.Items.Count - 1
				ListBox1.SelectedIndex = listindex
			Else
				PropertyGrid1.SelectedObject = Nothing
			End If
		End If
	End Sub

	Protected Overrides Sub cmdResetChanges_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim index As Integer

		index = GetCollectionIndex()

		If index >= 0 Then
			' The snapshot is cloned again, so it stays unchanged and can be restored more than
			' once.
			m_CollectionNamed.Item(index) = CType(m_CurrentObject.Clone, cModelNamed)

			PropertyGrid1.SelectedObject = m_CollectionNamed.Item(index)
			m_CollectionNamed.Item(index).SetAttributesForPropertyGrid("")
			PropertyGrid1.Refresh()
		End If
	End Sub

	Protected Overrides Sub cmdResetDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim index As Integer
		Dim pname As String

		index = GetCollectionIndex()

		If index >= 0 Then
			' Initialize resets the whole item, so the name is saved here and restored with Alive
			' afterwards; the item keeps its identity and stays in the list.
			pname = m_CollectionNamed.Item(index).Name
			m_CollectionNamed.Item(index).Initialize()
			m_CollectionNamed.Item(index).Name = pname
			m_CollectionNamed.Item(index).Alive = True

			PropertyGrid1.SelectedObject = m_CollectionNamed.Item(index)
			m_CollectionNamed.Item(index).SetAttributesForPropertyGrid("")
			PropertyGrid1.Refresh()
		End If
	End Sub

	Protected Overrides Sub SetListBoxDataSource()
		Dim model As cModelNamed

		' Clearing DataSource first makes the list box rebind to the freshly built ArrayList.
		ListBox1.DataSource = Nothing

		m_ArrayList = New ArrayList
		For index As Integer = 0 To m_CollectionNamed.Count - 1
			model = m_CollectionNamed.Item(index)
			If model.Alive Then m_ArrayList.Add(model)
		Next

		ListBox1.DataSource = m_ArrayList
		' DisplayMember and ValueMember are set only when there is at least one item.
		If m_ArrayList.Count > 0 Then
			ListBox1.DisplayMember = "Name"
			ListBox1.ValueMember = "Name"
		End If
	End Sub

	Public Overrides Sub SetCollection(ByVal MyCollection As Object, ByVal GUID As String, ByVal PropertyName As String)
		MyBase.SetCollection(MyCollection, GUID, PropertyName)

		If Not m_CollectionNotRecognized Then
			m_CollectionNamed = TryCast(MyCollection, INamedCollection)
			If m_CollectionNamed IsNot Nothing Then
				m_CollectionItemType = m_CollectionNamed.ItemType
			Else
				' A collection that does not implement INamedCollection is marked unrecognized,
				' even when the base class accepted it.
				m_CollectionNotRecognized = True
			End If
		End If
	End Sub

	Protected Overrides Sub InitializeTextItems()
		GroupBox2.Text = "List of Properties"
		cmdAddNew.Text = "Add New Property"
		cmdAddCopy.Text = "Add Copy of Property"
		cmdDelete.Text = "Delete Property"
	End Sub

	Protected Overrides Sub InitializeListBoxSelectedIndex()
		ListBox1_SelectedIndexChanged(New Object, New System.EventArgs)
	End Sub

	''' <summary>
	''' This is left empty because the item's own PropertyValueChanged handler, attached on
	''' selection, receives the grid's changes.
	''' </summary>
	Protected Overrides Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
	End Sub

	Protected Overrides Function GetCollectionIndex() As Integer
		If ListBox1.SelectedIndex >= 0 Then
			' The index comes from the collection's GetIndex looked up by the selected name, and
			' -1 is returned when nothing is selected.
			Return m_CollectionNamed.GetIndex(ListBox1.SelectedValue.ToString)
		End If
		Return -1
	End Function

End Class
