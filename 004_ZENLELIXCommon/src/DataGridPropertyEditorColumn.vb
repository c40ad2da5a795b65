' Provides a DataGrid column style that edits and draws its cells through one hidden fEditor
' control kept as a child of the grid. Edit loads the cell value into the editor, lays it over the
' cell and subscribes to ValueChanged. The first change after that sets m_IsEditing and tells the
' grid that editing has started. Commit converts the editor value according to the bound
' property's cUnitAttribute and writes it back. Abort and ConcedeFocus unsubscribe the handler.
' Cells that are not being edited are painted by the editor's DrawData.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms


#End Region

''' <summary>
''' The column keeps a single editor; the grid only ever edits one cell of the column at a time.
''' </summary>
Public Class DataGridPropertyEditorColumn
  Inherits System.Windows.Forms.DataGridColumnStyle

#Region "Private Variables"

  ''' <summary>
  ''' This one instance is reused for every row and is only moved over whichever cell is being
  ''' edited.
  ''' </summary>
  Private mPropertyEditor As New fEditor
  ''' <summary>
  ''' Set by the first ValueChanged after Edit and cleared by Commit or Abort. It decides whether
  ''' Edit reloads the cell value and whether Commit writes anything.
  ''' </summary>
  Private m_IsEditing As Boolean

#End Region

  Public Sub New()
    ' The editor stays hidden until Edit places it over a visible cell.
    mPropertyEditor.Visible = False
  End Sub

#Region "Public Properties"

  ''' <summary>
  ''' These four properties hold no state of their own. They read and write the editor's settings,
  ''' so a change applies to every cell of the column.
  ''' </summary>
  <cDescription("The type of the property that is being edited."), _
  cCategory("Appearance"), _
  TypeConverter(GetType(cGlobalConverter))> _
  Public Property PropertyType() As Type
    Get
      Return mPropertyEditor.PropertyType
    End Get
    Set(ByVal value As Type)
      mPropertyEditor.PropertyType = value
    End Set
  End Property

  <TypeConverter(GetType(cGlobalConverter)), _
  cCategory("Appearance"), _
  cDescription("The type of the property that is being edited.")> _
  Public Property Converter() As TypeConverter
    Get
      Return mPropertyEditor.Converter
    End Get
    Set(ByVal value As TypeConverter)
      mPropertyEditor.Converter = value
    End Set
  End Property

  <TypeConverter(GetType(cGlobalConverter)), _
  cCategory("Appearance"), _
  cDescription("The type of the property that is being edited.")> _
  Public Property Editor() As UITypeEditor
    Get
      Return mPropertyEditor.Editor
    End Get
    Set(ByVal value As UITypeEditor)
      mPropertyEditor.Editor = value
    End Set
  End Property

  <cDescription("Should the data be convertered to a string before being written back to the data source?"), _
  cCategory("Appearance")> _
  Public Property UseStringAsUnderlyingType() As Boolean
    Get
      Return mPropertyEditor.UseStringAsUnderlyingType
    End Get
    Set(ByVal value As Boolean)
      mPropertyEditor.UseStringAsUnderlyingType = value
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Commit scans this descriptor's attributes for a cUnitAttribute, so it must be set before an
  ''' edit is committed. Any exception raised there takes the Catch path and aborts the edit.
  ''' </summary>
  Public Sub SetPropertyDescriptorForEditor(ByVal inProperty As PropertyDescriptor)
    mPropertyEditor.CurrentPropertyDescriptor = inProperty
  End Sub

  Protected Overrides Sub SetDataGrid(ByVal value As System.Windows.Forms.DataGrid)
    MyBase.SetDataGrid(value)
    ' The base call has attached the grid, so the editor can copy its font and the table style's
    ' colors to match the painted cells.
    mPropertyEditor.Font = Me.DataGridTableStyle.DataGrid.Font
    mPropertyEditor.ForeColor = Me.DataGridTableStyle.ForeColor
    mPropertyEditor.BackColor = Me.DataGridTableStyle.BackColor
  End Sub

  ''' <summary>
  ''' m_IsEditing is left as it is, so a pending edit remains until the grid calls Commit or Abort.
  ''' </summary>
  Protected Overrides Sub ConcedeFocus()
    RemoveHandler mPropertyEditor.ValueChanged, AddressOf propertyEditorValueChanged
    mPropertyEditor.Visible = False
    MyBase.ConcedeFocus()
  End Sub

  Protected Overrides Sub Abort(ByVal rowNum As Integer)
    ' Clearing the flag makes the next Edit reload the stored value. Invalidate then repaints the
    ' cell from the data source.
    m_IsEditing = False
    RemoveHandler mPropertyEditor.ValueChanged, AddressOf propertyEditorValueChanged
    Me.Invalidate()
  End Sub

  Protected Overrides Function Commit(ByVal dataSource As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Boolean

    ' An empty rectangle takes the editor off the cell before any write happens.
    mPropertyEditor.Bounds = Rectangle.Empty
    RemoveHandler mPropertyEditor.ValueChanged, AddressOf propertyEditorValueChanged

    ' If ValueChanged never fired since Edit, nothing is written and the commit counts as
    ' successful.
    If Not m_IsEditing Then
      Return True
    End If
    m_IsEditing = False
    Try
      ' Only the first cUnitAttribute is used. If there is none, UnitsType keeps its default enum
      ' value.
      Dim UnitsType As cDisplayUnit.eType
      For Each MyAttribute As System.Attribute In _
               mPropertyEditor.CurrentPropertyDescriptor.Attributes
        If TypeOf MyAttribute Is cUnitAttribute Then
          Dim CurrentAttribute As cUnitAttribute = CType(MyAttribute, cUnitAttribute)
          UnitsType = CurrentAttribute.CurrentUnitsType
          Exit For
        End If
      Next
      Dim Value As Object
      If cDisplayUnit.UnitsTypeIsText(UnitsType) Then
        Value = mPropertyEditor.Value
      Else
        ' Numeric units go through xMath.CDblX on the string form of the value. The double is then
        ' passed to GetDisplayValue with the units type before being stored.
        Value = cDisplayUnit.GetDisplayValue(xMath.CDblX(CStr(mPropertyEditor.Value)), UnitsType)
      End If

      Me.SetColumnValueAtRow(dataSource, rowNum, Value)
    Catch e As Exception
      ' A failure in conversion or in the write drops the edit through Abort. Returning False
      ' tells the grid the commit failed.
      Abort(rowNum)

      Return False
    End Try

    Me.Invalidate()
    Return True

  End Function

  Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, _
                               ByVal rowNum As Integer, _
                               ByVal bounds As System.Drawing.Rectangle, _
                               ByVal [readOnly] As Boolean, _
                               ByVal instantText As String, _
                               ByVal cellIsVisible As Boolean)

    ' While an edit is pending, a repeated Edit call keeps the user's value instead of reloading
    ' the cell.
    If Not m_IsEditing Then
      ' Set the value of the editor to the value the cell.
      Dim val As Object = Me.GetColumnValueAtRow(source, rowNum)
      mPropertyEditor.Value = val
    End If

    ' Set the bounds of the editor to the bounds of the cell
    If cellIsVisible Then
      mPropertyEditor.Bounds = bounds
      ' Make the editor visible again (it was set to invisible in
      ' ConcedeFocus).
      mPropertyEditor.Visible = True
      ' Removing the handler before adding it leaves a single subscription after repeated Edit
      ' calls. Subscribing after Value is set keeps the load from counting as a user change.
      RemoveHandler mPropertyEditor.ValueChanged, AddressOf propertyEditorValueChanged
      AddHandler mPropertyEditor.ValueChanged, AddressOf propertyEditorValueChanged
    Else
      mPropertyEditor.Visible = False
    End If
    If mPropertyEditor.Visible Then
      ' This repaints the grid area under the editor's new position.
      Me.DataGridTableStyle.DataGrid.Invalidate(bounds)
    End If
  End Sub

  Protected Overrides Function GetPreferredSize(ByVal g As System.Drawing.Graphics, _
                                                ByVal value As Object) As System.Drawing.Size

    ' The width is fixed at 100. The height is the editor's preferred height plus 4, for example
    ' 20 becomes 24, the same as the two height overrides below.
    Dim s As New Size(100, mPropertyEditor.PreferredHeight + 4)
    Return s

  End Function

  Protected Overrides Function GetMinimumHeight() As Integer
    Return mPropertyEditor.PreferredHeight + 4
  End Function

  Protected Overrides Function GetPreferredHeight(ByVal g As System.Drawing.Graphics, _
                                                  ByVal value As Object) As Integer

    Return mPropertyEditor.PreferredHeight + 4

  End Function

  Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                                ByVal bounds As System.Drawing.Rectangle, _
                                ByVal source As System.Windows.Forms.CurrencyManager, _
                                ByVal rowNum As Integer)

    ' Without an alignment argument, the cell is drawn left-to-right.
    Me.Paint(g, bounds, source, rowNum, False)

  End Sub

  Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                                ByVal bounds As System.Drawing.Rectangle, _
                                ByVal source As System.Windows.Forms.CurrencyManager, _
                                ByVal rowNum As Integer, _
                                ByVal alignToRight As Boolean)
    ' The brushes come from the table style and are disposed by Using once the cell is drawn.
    Using backBr As New SolidBrush(Me.DataGridTableStyle.BackColor), _
          foreBr As New SolidBrush(Me.DataGridTableStyle.ForeColor)
      Paint(g, bounds, source, rowNum, _
            backBr, _
            foreBr, _
            alignToRight)
    End Using

  End Sub

  Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
                                ByVal bounds As System.Drawing.Rectangle, _
                                ByVal source As System.Windows.Forms.CurrencyManager, _
                                ByVal rowNum As Integer, _
                                ByVal backBrush As System.Drawing.Brush, _
                                ByVal foreBrush As System.Drawing.Brush, _
                                ByVal alignToRight As Boolean)

    ' Get the value from the column in the current row.
    Dim val As Object = Me.GetColumnValueAtRow(source, rowNum)
    Dim rect As Rectangle = bounds
    Dim format As New StringFormat()

    If alignToRight Then format.FormatFlags = StringFormatFlags.DirectionRightToLeft
    Select Case Me.Alignment
      Case HorizontalAlignment.Left
        format.Alignment = StringAlignment.Near
      Case HorizontalAlignment.Right
        format.Alignment = StringAlignment.Far
      Case HorizontalAlignment.Center
        format.Alignment = StringAlignment.Center
    End Select
    ' NoWrap is ORed in after the right-to-left flag, so both flags survive.
    format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap

    ' The cell background is cleared first. The editor's DrawData then draws the value with the
    ' foreground brush and the format built here.
    g.FillRectangle(backBrush, rect)

    mPropertyEditor.DrawData(g, rect, val, foreBrush, format)
    format.Dispose()

  End Sub

  Protected Overrides Sub SetDataGridInColumn(ByVal value As System.Windows.Forms.DataGrid)
    MyBase.SetDataGridInColumn(value)
    ' The editor is detached from any earlier parent before being added to the new grid. A Nothing
    ' grid only detaches it.
    If Not mPropertyEditor.Parent Is Nothing Then
      mPropertyEditor.Parent.Controls.Remove(mPropertyEditor)
    End If

    If Not value Is Nothing Then
      value.Controls.Add(mPropertyEditor)
    End If

  End Sub

  ''' <summary>
  ''' The first change marks the cell as edited and calls ColumnStartedEditing, which lets the grid
  ''' know a Commit is needed. Later changes are ignored until Commit or Abort clears the flag.
  ''' </summary>
  Private Sub propertyEditorValueChanged(ByVal sender As Object, _
                                         ByVal e As System.EventArgs)

    ' Do not care about the value change event if we are programatically
    ' setting the value of the property editor.
    If m_IsEditing Then
      Return
    End If

    m_IsEditing = True
    MyBase.ColumnStartedEditing(mPropertyEditor)

  End Sub

#Region "cTable attributes"

  ''' <summary>
  ''' Each nested attribute here only forwards its constructor arguments and returns
  ''' cGlobalConverter from MyType.
  ''' </summary>
  Public Class cDescriptionAttribute : Inherits Global.ZENLELIX.Common.cDescriptionAttribute
    Public Sub New(ByVal Description As String)
      MyBase.New(Description)
    End Sub
    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGlobalConverter)
      End Get
    End Property
  End Class

  Public Class cCategoryAttribute : Inherits Global.ZENLELIX.Common.cCategoryAttribute
    Public Sub New(ByVal CategoryData As String)
      MyBase.New(CategoryData)
    End Sub
    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGlobalConverter)
      End Get
    End Property
  End Class

  Public Class cDisplayNameAttribute : Inherits Global.ZENLELIX.Common.cDisplayNameAttribute
    Public Sub New(ByVal DisplayText As String)
      MyBase.New(DisplayText)
    End Sub

    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGlobalConverter)
      End Get
    End Property
  End Class

  Public Class cTableAttribute : Inherits Global.ZENLELIX.Common.cTableAttribute
    Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
      MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
    End Sub

    Protected Overrides ReadOnly Property MyType() As System.Type
      Get
        Return GetType(cGlobalConverter)
      End Get
    End Property
  End Class

#End Region

End Class
