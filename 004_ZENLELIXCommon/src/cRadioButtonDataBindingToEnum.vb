Imports System.Windows.Forms

''' <summary>
''' Binds a group of radio buttons to one enumeration property. Button i stands for EnumItem(i),
''' and checking it writes that value to the property.
''' </summary>
Friend Class cRadioButtonDataBindingToEnum

  ' Status change programaming for radiobuttons with propertyname of an enum
  ' http://www.vbforums.com/showthread.php?t=258729

#Region " Private State Variables "

  Public Delegate Sub RadioButtonDelegateHandler()
  Private m_RadioButtonDelegate As RadioButtonDelegateHandler
  
  Private m_DataSource As Object
  Private m_DataMember As String
  Private m_RadioButtons() As RadioButton
  Private m_EnumItem() As Object

#End Region

  Public Function Initialize(ByVal RadioButtons() As RadioButton, ByVal EnumItem() As Object, _
                             ByVal DataSource As Object, ByVal DataMember As String, ByVal FormName As String) As Boolean

    Try

      ' RadioButtons and EnumItem are paired by index. EnumItem needs at least as many entries,
      ' or the indexing fails and Initialize returns False.
      Dim LastIndex As Integer = UBound(RadioButtons)

      m_DataSource = DataSource
      m_DataMember = DataMember
      Dim EnumValue As Object
      Dim MyProperty As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(m_DataSource)(m_DataMember)
      ' A missing property or a Nothing value makes the loop throw. Handlers already added
      ' before that point stay attached.
      EnumValue = MyProperty.GetValue(DataSource)

      ReDim m_RadioButtons(LastIndex), m_EnumItem(LastIndex)
      For Ind As Integer = 0 To LastIndex

        'Set a reference to each control when assigning the object variables:
        Dim rb As RadioButton = RadioButtons(Ind)

        ' A Nothing entry leaves a gap in both arrays. The Equals test in
        ' RadioButton_CheckedChanged is False for that gap, so it is skipped.
        If Not rb Is Nothing Then

          'Since these variables are not going out of scope, set a reference to the correct control:
          m_RadioButtons(Ind) = rb
          m_EnumItem(Ind) = EnumItem(Ind)
          'Add the handler method to entirely handle the situation for this control:
          AddHandler rb.CheckedChanged, AddressOf RadioButton_CheckedChanged

          'Initial the checked state of the control when the form loads:
          If EnumValue.Equals(m_EnumItem(Ind)) Then rb.Checked = True

          ' Use enumeration descriptor if applcable
          rb.Text = cEnumTypeConverter.GetEnumDescription(m_EnumItem(Ind))

        End If
      Next
      Return True
    Catch e As Exception
      Return False
    End Try

  End Function

  Public Sub RadioButton_CheckedChanged(ByVal sender As Object, _
                                         ByVal e As System.EventArgs)

    Dim MyProperty As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(m_DataSource)(m_DataMember)
    Dim LastIndex As Integer = UBound(m_RadioButtons)

    'When the checked state of a radiobutton has changed, check to see that the
    'checked state of the radiobutton equals true and that the correct radiobutton
    'control initiated the event, else just return without doing anything at all.
    'Since the event gets raised twice for each change (once for the checked radiobutton and 
    '             once for the unchecked radiobutton) state of the radiobutton equals true.

    For Ind As Integer = 0 To LastIndex
      ' Only the button that became checked writes a value. The button that was unchecked raises
      ' the same event and is ignored.
      If sender.Equals(m_RadioButtons(Ind)) AndAlso m_RadioButtons(Ind).Checked Then
        MyProperty.SetValue(m_DataSource, m_EnumItem(Ind))
        ' The client callback runs only after the property has been set.
        If Not m_RadioButtonDelegate Is Nothing Then m_RadioButtonDelegate.Invoke()
        Exit For
      End If
    Next
  End Sub

  ''' <summary>
  ''' Holds a single callback. A later call replaces it.
  ''' </summary>
  Public Sub OnRadioButtonCheckedChanged(ByVal ClientMethod As RadioButtonDelegateHandler)
    m_RadioButtonDelegate = ClientMethod
  End Sub

End Class
