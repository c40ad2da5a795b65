' Example: sets up xApplication with metric database units (m, kN, C), opens a form with a
' cGraph of two curves in a PictureBox, a text box bound through cTextBoxDataBinding to a span
' length shown in display units (mm), and a button that opens fPropGrid on the graph.
' Start: mono GraphExample.exe [seconds]; given a number of seconds it ends itself after that.
Imports System.ComponentModel
Imports ZENLELIX.Common

Module GraphExample

    ''' <summary>
    ''' The bound object: a length held in database units.
    ''' </summary>
    Public Class cSpan
        Inherits cModelBase

        Private m_Length As Double = 6.0

        Public Sub New()
            MyBase.New(True)
        End Sub

        <cUnit(cDisplayUnit.eType.Length, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo)>
        <cDisplayName("Span Length")>
        <cDescription("Length of the span.")>
        Public Property Length() As Double
            Get
                Return m_Length
            End Get
            Set(ByVal value As Double)
                m_Length = value
            End Set
        End Property

        Public Overrides Function Clone() As cModelBase
            Dim MyCopy As New cSpan
            MyCopy.m_Length = m_Length
            Return MyCopy
        End Function
    End Class

    <STAThread()>
    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()

        Dim MyUnits As New cUnits
        MyUnits.Length = cUnits.eLength.m
        MyUnits.Force = cUnits.eForce.kN
        MyUnits.Temperature = cUnits.eTemperature.C
        xApplication.ObjectModel.DatabaseUnits = MyUnits

        Dim MyForm As New Form With {.Text = "cGraph example", .ClientSize = New Size(640, 470)}
        Dim MyPicture As New PictureBox With {.Location = New Point(10, 10), .Size = New Size(620, 380)}
        Dim lblSpan As New Label With {.Location = New Point(10, 404), .AutoSize = True}
        Dim txtSpan As New TextBox With {.Location = New Point(110, 400), .Width = 100}
        Dim lblUnits As New Label With {.Location = New Point(215, 404), .AutoSize = True}
        Dim cmdGrid As New Button With {.Location = New Point(480, 398), .Size = New Size(150, 26), .Text = "Graph Properties..."}
        Dim MyTip As New ToolTip
        MyForm.Controls.AddRange(New Control() {MyPicture, lblSpan, txtSpan, lblUnits, cmdGrid})

        Dim MyGraph As New cGraph(MyForm, MyPicture, "Graph", True, "Two curves", "x", "y")
        Dim n As Integer
        Dim x(40), ySin(40), yCos(40) As Double
        For i As Integer = 0 To 40
            x(i) = i * 0.25
            ySin(i) = 100 * Math.Sin(x(i))
            yCos(i) = 60 * Math.Cos(x(i))
        Next
        MyGraph.AddPlotFunction(n)
        MyGraph.PlotFunction(n).SetPoints(x, ySin)
        MyGraph.PlotFunction(n).LegendText = "100 sin x"
        MyGraph.AddPlotFunction(n)
        MyGraph.PlotFunction(n).SetPoints(x, yCos)
        MyGraph.PlotFunction(n).LegendText = "60 cos x"
        MyGraph.PlotFunction(n).LineColor = Color.Red

        Dim MySpan As New cSpan
        Dim MyBinding As cTextBoxDataBinding = Nothing
        cTextBoxDataBinding.BindOneTextBox(MyBinding, lblSpan, txtSpan, lblUnits, MyTip, MySpan, "Length")

        AddHandler cmdGrid.Click,
            Sub()
                Dim MyGrid As New fPropGrid
                MyGrid.picBox.Visible = False
                MyGrid.Text = "Graph Data"
                MyGrid.PropertyGrid1.SelectedObject = MyGraph
                MyGrid.ShowDialog(MyForm)
                MyGrid.Dispose()
                MyGraph.DrawNow(True)
            End Sub
        AddHandler MyForm.Shown, Sub() MyGraph.DrawNow(True)

        Dim Seconds As Integer
        If args.Length > 0 AndAlso Integer.TryParse(args(0), Seconds) Then
            Dim MyTimer As New Timer With {.Interval = Seconds * 1000}
            AddHandler MyTimer.Tick, Sub() Environment.Exit(0)
            MyTimer.Start()
        End If
        Application.Run(MyForm)
    End Sub

End Module
