' Stand-in for the analysis host's API: the model's records, kept in memory and written
' field by field (public fields) to the stand-in's model file.

''' <summary>A named record of the model.</summary>
Partial Public Class Rec
    Public Name As String = ""
End Class

''' <summary>Named records in creation order; names compare without case.</summary>
Partial Public Class Store(Of T As {Rec, New})
    Public ReadOnly Items As New List(Of T)

    Public Function Find(Name As String) As T
        For Each r As T In Items
            If String.Equals(r.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>Adds a record; "" takes the next free number. Nothing when the name is taken.</summary>
    Public Function Add(Name As String) As T
        If Name Is Nothing OrElse Name = "" Then
            Dim i As Integer = Items.Count + 1
            While Find(CStr(i)) IsNot Nothing
                i += 1
            End While
            Name = CStr(i)
        ElseIf Find(Name) IsNot Nothing Then
            Return Nothing
        End If
        Dim r As New T
        r.Name = Name
        Items.Add(r)
        Return r
    End Function

    Public Function GetOrAdd(Name As String) As T
        Dim r As T = Find(Name)
        If r Is Nothing Then r = Add(Name)
        Return r
    End Function

    Public Function Names() As String()
        Return Items.Select(Function(r) r.Name).ToArray()
    End Function

    ''' <summary>GetNameList shape: count and 0-based names.</summary>
    Public Function List(ByRef NumberNames As Integer, ByRef MyName() As String) As Integer
        MyName = Names() : NumberNames = MyName.Length
        Return 0
    End Function
End Class

''' <summary>Everything the model holds. Clear empties it.</summary>
Partial Public Class ModelData
    Public Points As New Store(Of PointRec)
    Public Frames As New Store(Of FrameRec)
    Public Cables As New Store(Of CableRec)
    Public Tendons As New Store(Of TendonRec)
    Public Links As New Store(Of LinkRec)
    Public Areas As New Store(Of AreaRec)
    Public Solids As New Store(Of SolidRec)
    Public GDispls As New Store(Of GDisplRec)
    Public Bridges As New Store(Of BridgeRec)
    Public Materials As New Store(Of MaterialRec)
    Public FrameProps As New Store(Of FramePropRec)
    Public AreaProps As New Store(Of AreaPropRec)
    Public CableProps As New Store(Of CablePropRec)
    Public Patterns As New Store(Of PatternRec)
    Public Cases As New Store(Of CaseRec)
    Public StageOps As New List(Of StageOpRec)
    Public Combos As New Store(Of ComboRec)
    Public PointLoads As New List(Of PointLoadRec)
    Public LineLoads As New List(Of LineLoadRec)
    Public AreaLoads As New List(Of AreaLoadRec)
    Public RefLines As New Store(Of RefLineRec)
    ''' <summary>Cases that ran, with the weight of each load pattern at run time.</summary>
    Public Ran As New Dictionary(Of String, Dictionary(Of String, Double))(StringComparer.OrdinalIgnoreCase)

    Public Sub Clear()
        For Each l As IList In Lists()
            l.Clear()
        Next
        Ran.Clear()
    End Sub

    ''' <summary>The record lists in file order.</summary>
    Public Function Lists() As IList()
        Return {Materials.Items, FrameProps.Items, AreaProps.Items, CableProps.Items, Points.Items, Frames.Items, Cables.Items,
                Tendons.Items, Links.Items, Areas.Items, Solids.Items, GDispls.Items, Bridges.Items, Patterns.Items, Cases.Items,
                StageOps, Combos.Items, PointLoads, LineLoads, AreaLoads, RefLines.Items}
    End Function
End Class

Partial Public Class PointRec : Inherits Rec
    Public X, Y, Z As Double
    Public GUID As String = ""
    Public Restraint(5) As Boolean
    Public Spring(5) As Double
End Class

''' <summary>Two-point objects: frames, cables, tendons and links.</summary>
Partial Public Class LineRec : Inherits Rec
    Public P1 As String = "", P2 As String = "", Prop As String = "None", GUID As String = ""
    Public Angle As Double, Advanced As Boolean
    Public II(5), JJ(5) As Boolean, StartValue(5), EndValue(5) As Double
    Public AutoOffset As Boolean, L1, L2, RZ As Double
    Public CardinalPoint As Integer = 10, Mirror2, StiffTransform As Boolean
    Public Offset1(2), Offset2(2) As Double, InsCSys As String = "Local"
End Class
Partial Public Class FrameRec : Inherits LineRec
End Class
Partial Public Class CableRec : Inherits LineRec
End Class
Partial Public Class TendonRec : Inherits LineRec
End Class
Partial Public Class LinkRec : Inherits LineRec
End Class

Partial Public Class AreaRec : Inherits Rec
    Public Points() As String = {}
    Public Prop As String = "Default", GUID As String = ""
    Public Angle As Double
End Class

Partial Public Class SolidRec : Inherits Rec
    Public Points() As String = {}
End Class

''' <summary>Generalized displacement: the sum of SF(6*i+k) times DOF k of Points(i).</summary>
Partial Public Class GDisplRec : Inherits Rec
    Public MyType As Integer = 1
    Public Points() As String = {}
    Public SF() As Double = {}
End Class

''' <summary>Bridge object: its superstructure frames end to end, and its super cuts.</summary>
Partial Public Class BridgeRec : Inherits Rec
    Public Frames() As String = {}
    Public CutPercent() As Double = {}
    Public CutBefore() As Integer = {}
End Class

Partial Public Class MaterialRec : Inherits Rec
    Public MatType As Integer = 3, SymType As Integer, Color As Integer = -1, Notes As String = "", GUID As String = ""
    Public E, U, A, W, Mass As Double
    Public Damping(4) As Double
    Public Fc, FcsFactor, StrainAtFc, StrainUltimate, FinalSlope, FrictionAngle, DilatationalAngle As Double
    Public IsLightweight As Boolean, SSType, SSHysType As Integer
    Public Fy, Fu, EFy, EFu, StrainAtHardening, StrainAtMaxStress, StrainAtRupture, SFinalSlope As Double
End Class

Partial Public Class FramePropRec : Inherits Rec
    Public PropType As Integer, Mat As String = "", FileName As String = "", Color As Integer = -1, Notes As String = "", GUID As String = ""
    Public T3, T2, Tf, Tw, T2b, Tfb, Dis, Thick, Radius, Lip, LipAngle As Double
    Public Area, As2, As3, Torsion, I22, I33, S22, S33, Z22, Z33, R22, R33 As Double
    Public Shapes() As String = {}, ShapeTypes() As Integer = {}, DesignType As Integer
End Class

Partial Public Class AreaPropRec : Inherits Rec
    Public PropType As Integer = 1, ShellType As Integer = 1, Drilling As Boolean, Mat As String = ""
    Public MatAng, Thickness, Bending As Double, PlaneType As Integer = 1, Incompatible As Boolean
    Public Modifiers() As Double = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
    Public Color As Integer = -1, Notes As String = "", GUID As String = ""
End Class

Partial Public Class CablePropRec : Inherits Rec
    Public Mat As String = "", Area As Double, Color As Integer = -1, Notes As String = "", GUID As String = ""
End Class

Partial Public Class PatternRec : Inherits Rec
    Public MyType As Integer = 8, SelfWT As Double
End Class

''' <summary>A load case: CaseType 1 linear static, 2 nonlinear static; SubType 1 nonlinear, 2 staged.</summary>
Partial Public Class CaseRec : Inherits Rec
    Public CaseType As Integer = 1, SubType As Integer, DesignType As Integer = 8, DesignTypeOption, Auto As Integer
    Public InitialCase As String = "", ModalCase As String = ""
    Public LoadType() As String = {}, LoadName() As String = {}, SF() As Double = {}
    Public GeomNL, HingeUnloading As Integer, MatNL As Boolean
    Public LoadControl As Integer = 1, DispType As Integer = 1, Displ As Double, Monitor As Integer = 1, DOF As Integer = 1
    Public PointName As String = "", GDispl As String = ""
    Public SaveMultiple As Boolean, MinSaved As Integer = 10, MaxSaved As Integer = 100, PositiveOnly As Boolean = True
    Public MaxTotalSteps As Integer = 200, MaxFailedSubSteps As Integer = 50, MaxIterCS As Integer = 10, MaxIterNR As Integer = 40
    Public TolConvD As Double = 0.0001, UseEventStepping As Boolean = True, TolEventD As Double = 0.01
    Public MaxLineSearchPerIter As Integer = 20, TolLineSearch As Double = 0.1, LineSearchStepFact As Double = 1.618
    Public TolConvF As Double = 0.00001, MaxIter As Integer = 10, AccelFact As Double = 1, NoStop As Boolean
    Public StagedSaveOption As Integer = 1, StagedMinSteps, StagedMinStepsTD As Integer
    Public Duration() As Integer = {}, Output() As Boolean = {}, OutputName() As String = {}, Comment() As String = {}
    Public Run As Boolean = True
End Class

''' <summary>One operation of a stage of a staged case; operations 3 and 4 load MyName (type MyType) scaled by SF.</summary>
Partial Public Class StageOpRec : Inherits Rec
    Public Stage, Operation As Integer, ObjectType As String = "", ObjectName As String = "", Age As Integer
    Public MyType As String = "", MyName As String = "", SF As Double
End Class

Partial Public Class ComboRec : Inherits Rec
    Public ComboType As Integer
    Public CTypes() As Integer = {}, CName() As String = {}, SF() As Double = {}
End Class

''' <summary>Force (or ground displacement, Displ) on a point: F1, F2, F3, M1, M2, M3.</summary>
Partial Public Class PointLoadRec : Inherits Rec
    Public Pat As String = "", Displ As Boolean, CSys As String = "Global"
    Public Value(5) As Double
End Class

''' <summary>Distributed (Dist) or point load on a frame, cable or tendon (Kind).</summary>
Partial Public Class LineLoadRec : Inherits Rec
    Public Kind As String = "Frame", Pat As String = "", Dist As Boolean, MyType As Integer = 1, Dir As Integer = 10
    Public CSys As String = "Global", RD1, RD2, D1, D2, V1, V2 As Double
End Class

''' <summary>Area load; Kind is Uniform, ToFrame, Surface or Wind.</summary>
Partial Public Class AreaLoadRec : Inherits Rec
    Public Kind As String = "Uniform", Pat As String = "", Dir As Integer = 10, Value As Double, CSys As String = "Global"
    Public DistType As Integer = 2, Face As Integer = -1, PatternName As String = "", MyType As Integer = 1
End Class

''' <summary>General reference line with plan and elevation points; IsBLL once converted to a bridge layout line.</summary>
Partial Public Class RefLineRec : Inherits Rec
    Public DiscLength, DiscAngle As Double, CSys As String = "Global", Color As Integer = -1, Visible As Boolean = True
    Public PType() As Integer = {}, PV1() As Double = {}, PV2() As Double = {}, PV3() As Double = {}, PX() As Double = {}, PY() As Double = {}
    Public EType() As Integer = {}, EV1() As Double = {}, EV2() As Double = {}, EV3() As Double = {}, ES() As Double = {}, EZ() As Double = {}
    Public IsBLL As Boolean, FirstStation, OffX, OffY, OffZ As Double, BLLCSys As String = ""
End Class
