' Stand-in for the analysis host's API: materials, frame, area and cable properties, and
' the frame section catalog. CATALOG FILE (*.pro, plain text of the stand-in's own):
' one section a line, "NAME TYPE d1 d2 ...", blank lines and lines starting with # skipped;
' TYPE is an eFramePropType name; the dimensions come in the order of DimNames below
' (I: t3 t2 tf tw t2b tfb; Channel, Tee, Angle, Box: t3 t2 tf tw; Pipe: t3 tw; Rectangular: t3 t2; Circle: t3).

Partial Public Class cPropMaterial
    Inherits cSub
    Private Function Mat(Name As String) As MaterialRec
        Return D.Materials.Find(Name)
    End Function

    ''' <summary>MatType 0 lists all materials.</summary>
    Public Function GetNameList(ByRef NumberNames As Integer, ByRef MyName() As String, Optional MatType As eMatType = 0) As Integer
        MyName = D.Materials.Items.Where(Function(r) MatType = 0 OrElse r.MatType = MatType).Select(Function(r) r.Name).ToArray()
        NumberNames = MyName.Length : Return 0
    End Function

    Public Overloads Function [GetType](Name As String, ByRef MatType As eMatType, ByRef SymType As Integer) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing Then Return 1
        MatType = CType(r.MatType, eMatType) : SymType = r.SymType : Return 0
    End Function

    ''' <summary>Creates the material, or gives an existing one the new type.</summary>
    Public Function SetMaterial(Name As String, MatType As eMatType, Optional Color As Integer = -1,
            Optional Notes As String = "", Optional GUID As String = "") As Integer
        ' An existing material keeps all its other data here, and a Color of -1 is stored as
        ' given. The host API instead resets every item of an existing material to its defaults
        ' and assigns a color itself for -1. Only types 1 to 5 pass here, while the host's
        ' eMatType also has rebar and tendon.
        If Name = "" OrElse MatType < 1 OrElse MatType > 5 Then Return 1
        Dim r As MaterialRec = D.Materials.GetOrAdd(Name)
        r.MatType = MatType : r.Color = Color : r.Notes = Notes : r.GUID = GUID
        Return 0
    End Function

    Public Function GetMPIsotropic(Name As String, ByRef E As Double, ByRef U As Double, ByRef A As Double, ByRef G As Double,
            Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing Then Return 1
        ' Temp is ignored in this stub, here and in every other material call. The host reads or
        ' writes the values defined at that temperature for a temperature-dependent material.
        E = r.E : U = r.U : A = r.A : G = r.E / (2 * (1 + r.U)) : Return 0
    End Function

    Public Function SetMPIsotropic(Name As String, E As Double, U As Double, A As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing OrElse E <= 0 OrElse U <= -1 OrElse U >= 0.5 Then Return 1
        r.E = E : r.U = U : r.A = A : Return 0
    End Function

    Public Function GetWeightAndMass(Name As String, ByRef W As Double, ByRef M As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing Then Return 1
        W = r.W : M = r.Mass : Return 0
    End Function

    ''' <summary>MyOption 1 sets the weight, 2 the mass; the other follows from g in the present length unit.</summary>
    Public Function SetWeightAndMass(Name As String, MyOption As Integer, Value As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing OrElse MyOption < 1 OrElse MyOption > 2 Then Return 1
        Dim u As String = M.GetPresentUnits().ToString().Split("_"c)(1)
        Dim g As Double = If(u = "in", 386.0886, If(u = "ft", 32.174, If(u = "mm", 9806.65, If(u = "cm", 980.665, 9.80665))))
        If MyOption = 1 Then r.W = Value : r.Mass = Value / g Else r.Mass = Value : r.W = Value * g
        Return 0
    End Function

    Public Function GetDamping(Name As String, ByRef ModalRatio As Double, ByRef ViscousMassCoeff As Double, ByRef ViscousStiffCoeff As Double,
            ByRef HystereticMassCoeff As Double, ByRef HystereticStiffCoeff As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing Then Return 1
        ModalRatio = r.Damping(0) : ViscousMassCoeff = r.Damping(1) : ViscousStiffCoeff = r.Damping(2)
        HystereticMassCoeff = r.Damping(3) : HystereticStiffCoeff = r.Damping(4) : Return 0
    End Function

    Public Function GetOConcrete_1(Name As String, ByRef Fc As Double, ByRef IsLightweight As Boolean, ByRef FcsFactor As Double,
            ByRef SSType As Integer, ByRef SSHysType As Integer, ByRef StrainAtFc As Double, ByRef StrainUltimate As Double,
            ByRef FinalSlope As Double, ByRef FrictionAngle As Double, ByRef DilatationalAngle As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing OrElse r.MatType <> eMatType.Concrete Then Return 1
        Fc = r.Fc : IsLightweight = r.IsLightweight : FcsFactor = r.FcsFactor : SSType = r.SSType : SSHysType = r.SSHysType
        StrainAtFc = r.StrainAtFc : StrainUltimate = r.StrainUltimate : FinalSlope = r.FinalSlope
        FrictionAngle = r.FrictionAngle : DilatationalAngle = r.DilatationalAngle : Return 0
    End Function

    Public Function SetOConcrete_1(Name As String, Fc As Double, IsLightweight As Boolean, FcsFactor As Double,
            SSType As Integer, SSHysType As Integer, StrainAtFc As Double, StrainUltimate As Double,
            FinalSlope As Double, FrictionAngle As Double, DilatationalAngle As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing OrElse r.MatType <> eMatType.Concrete OrElse Fc <= 0 Then Return 1
        r.Fc = Fc : r.IsLightweight = IsLightweight : r.FcsFactor = FcsFactor : r.SSType = SSType : r.SSHysType = SSHysType
        r.StrainAtFc = StrainAtFc : r.StrainUltimate = StrainUltimate : r.FinalSlope = FinalSlope
        r.FrictionAngle = FrictionAngle : r.DilatationalAngle = DilatationalAngle : Return 0
    End Function

    Public Function GetOSteel_1(Name As String, ByRef Fy As Double, ByRef Fu As Double, ByRef EFy As Double, ByRef EFu As Double,
            ByRef SSType As Integer, ByRef SSHysType As Integer, ByRef StrainAtHardening As Double, ByRef StrainAtMaxStress As Double,
            ByRef StrainAtRupture As Double, ByRef FinalSlope As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing OrElse r.MatType <> eMatType.Steel Then Return 1
        Fy = r.Fy : Fu = r.Fu : EFy = r.EFy : EFu = r.EFu : SSType = r.SSType : SSHysType = r.SSHysType
        StrainAtHardening = r.StrainAtHardening : StrainAtMaxStress = r.StrainAtMaxStress : StrainAtRupture = r.StrainAtRupture
        FinalSlope = r.SFinalSlope : Return 0
    End Function

    Public Function SetOSteel_1(Name As String, Fy As Double, Fu As Double, EFy As Double, EFu As Double,
            SSType As Integer, SSHysType As Integer, StrainAtHardening As Double, StrainAtMaxStress As Double,
            StrainAtRupture As Double, FinalSlope As Double, Optional Temp As Double = 0) As Integer
        Dim r As MaterialRec = Mat(Name)
        If r Is Nothing OrElse r.MatType <> eMatType.Steel OrElse Fy <= 0 OrElse Fu < Fy Then Return 1
        r.Fy = Fy : r.Fu = Fu : r.EFy = EFy : r.EFu = EFu : r.SSType = SSType : r.SSHysType = SSHysType
        r.StrainAtHardening = StrainAtHardening : r.StrainAtMaxStress = StrainAtMaxStress : r.StrainAtRupture = StrainAtRupture
        r.SFinalSlope = FinalSlope : Return 0
    End Function
End Class

Partial Public Class cPropFrame
    Inherits cSub
    ''' <summary>The dimension fields each section type takes, in catalog order.</summary>
    Friend Shared Function DimNames(t As eFramePropType) As String()
        Select Case t
            Case eFramePropType.SECTION_I : Return {"T3", "T2", "Tf", "Tw", "T2b", "Tfb"}
            Case eFramePropType.SECTION_CHANNEL, eFramePropType.SECTION_T, eFramePropType.SECTION_ANGLE, eFramePropType.SECTION_BOX
                Return {"T3", "T2", "Tf", "Tw"}
            Case eFramePropType.SECTION_DBLANGLE, eFramePropType.SECTION_DBCHANNEL : Return {"T3", "T2", "Tf", "Tw", "Dis"}
            Case eFramePropType.SECTION_PIPE : Return {"T3", "Tw"}
            Case eFramePropType.SECTION_RECTANGULAR : Return {"T3", "T2"}
            Case eFramePropType.SECTION_CIRCLE : Return {"T3"}
            Case Else : Return {}
        End Select
    End Function

    ''' <summary>Sections of a catalog file; a bare name is looked for beside the host program too.</summary>
    Private Function Catalog(FileName As String) As List(Of FramePropRec)
        Dim found As String = FileName
        For Each dir As String In {AppDomain.CurrentDomain.BaseDirectory, Path.GetDirectoryName(GetType(cPropFrame).Assembly.Location)}
            If Not IO.File.Exists(found) AndAlso Not Path.IsPathRooted(FileName) Then found = Path.Combine(dir, FileName)
        Next
        If Not IO.File.Exists(found) Then Return Nothing
        Dim list As New List(Of FramePropRec)
        For Each line As String In IO.File.ReadAllLines(found)
            Dim w() As String = line.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
            If w.Length < 2 OrElse w(0).StartsWith("#") Then Continue For
            Dim t As eFramePropType
            If Not [Enum].TryParse(w(1), True, t) Then Continue For
            Dim r As New FramePropRec With {.Name = w(0), .PropType = t, .FileName = FileName}
            Dim dn() As String = DimNames(t)
            For i As Integer = 0 To Math.Min(dn.Length, w.Length - 2) - 1
                GetType(FramePropRec).GetField(dn(i)).SetValue(r, Double.Parse(w(i + 2), CultureInfo.InvariantCulture))
            Next
            list.Add(r)
        Next
        Return list
    End Function

    Public Function GetPropFileNameList(FileName As String, ByRef NumberNames As Integer, ByRef MyName() As String, ByRef MyType() As eFramePropType,
            Optional PropType As eFramePropType = 0) As Integer
        Dim c As List(Of FramePropRec) = Catalog(FileName)
        If c Is Nothing Then NumberNames = 0 : MyName = {} : MyType = {} : Return 1
        c = c.Where(Function(r) PropType = 0 OrElse r.PropType = PropType).ToList()
        NumberNames = c.Count : MyName = c.Select(Function(r) r.Name).ToArray()
        MyType = c.Select(Function(r) CType(r.PropType, eFramePropType)).ToArray()
        Return 0
    End Function

    Public Function ImportProp(Name As String, MatProp As String, FileName As String, PropName As String,
            Optional Color As Integer = -1, Optional Notes As String = "", Optional GUID As String = "") As Integer
        Dim c As List(Of FramePropRec) = Catalog(FileName)
        If c Is Nothing OrElse D.Materials.Find(MatProp) Is Nothing Then Return 1
        Dim src As FramePropRec = c.FirstOrDefault(Function(r) Same(r.Name, PropName))
        If src Is Nothing Then Return 1
        Dim r2 As FramePropRec = Prop(Name, CType(src.PropType, eFramePropType), MatProp, Color, Notes, GUID)
        If r2 Is Nothing Then Return 1
        For Each f As String In DimNames(CType(src.PropType, eFramePropType))
            GetType(FramePropRec).GetField(f).SetValue(r2, GetType(FramePropRec).GetField(f).GetValue(src))
        Next
        r2.FileName = FileName
        Return 0
    End Function

    ''' <summary>MyType 0 lists all.</summary>
    Public Function GetNameList(ByRef NumberNames As Integer, ByRef MyName() As String, Optional PropType As eFramePropType = 0) As Integer
        MyName = D.FrameProps.Items.Where(Function(r) PropType = 0 OrElse r.PropType = PropType).Select(Function(r) r.Name).ToArray()
        NumberNames = MyName.Length : Return 0
    End Function

    Public Overloads Function [GetType](Name As String, ByRef PropType As eFramePropType) As Integer
        Dim r As FramePropRec = D.FrameProps.Find(Name)
        If r Is Nothing Then Return 1
        PropType = CType(r.PropType, eFramePropType) : Return 0
    End Function

    ''' <summary>Creates or redefines a property of a type (material must exist); Nothing on failure.</summary>
    Private Function Prop(Name As String, t As eFramePropType, MatProp As String, Color As Integer, Notes As String, GUID As String) As FramePropRec
        If Name = "" OrElse D.Materials.Find(MatProp) Is Nothing Then Return Nothing
        Dim r As FramePropRec = D.FrameProps.Find(Name)
        If r IsNot Nothing Then D.FrameProps.Items.Remove(r)
        r = D.FrameProps.Add(Name)
        r.PropType = t : r.Mat = D.Materials.Find(MatProp).Name : r.Color = Color : r.Notes = Notes : r.GUID = GUID
        Return r
    End Function

    Private Function SetDims(Name As String, t As eFramePropType, MatProp As String, Color As Integer, Notes As String,
            GUID As String, ParamArray v() As Double) As Integer
        If v.Any(Function(x) x < 0) OrElse v(0) <= 0 Then Return 1
        Dim r As FramePropRec = Prop(Name, t, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        Dim dn() As String = DimNames(t)
        For i As Integer = 0 To dn.Length - 1
            GetType(FramePropRec).GetField(dn(i)).SetValue(r, v(i))
        Next
        Return 0
    End Function

    Public Function SetRectangle(Name As String, MatProp As String, T3 As Double, T2 As Double,
            Optional Color As Integer = -1, Optional Notes As String = "", Optional GUID As String = "") As Integer
        Return SetDims(Name, eFramePropType.SECTION_RECTANGULAR, MatProp, Color, Notes, GUID, T3, T2)
    End Function

    Public Function SetCircle(Name As String, MatProp As String, T3 As Double,
            Optional Color As Integer = -1, Optional Notes As String = "", Optional GUID As String = "") As Integer
        Return SetDims(Name, eFramePropType.SECTION_CIRCLE, MatProp, Color, Notes, GUID, T3)
    End Function

    Public Function SetPipe(Name As String, MatProp As String, T3 As Double, TW As Double,
            Optional Color As Integer = -1, Optional Notes As String = "", Optional GUID As String = "") As Integer
        Return SetDims(Name, eFramePropType.SECTION_PIPE, MatProp, Color, Notes, GUID, T3, TW)
    End Function

    Public Function SetAngle(Name As String, MatProp As String, T3 As Double, T2 As Double, TF As Double, TW As Double,
            Optional Color As Integer = -1, Optional Notes As String = "", Optional GUID As String = "") As Integer
        Return SetDims(Name, eFramePropType.SECTION_ANGLE, MatProp, Color, Notes, GUID, T3, T2, TF, TW)
    End Function

    Public Function SetTee(Name As String, MatProp As String, T3 As Double, T2 As Double, TF As Double, TW As Double,
            Optional Color As Integer = -1, Optional Notes As String = "", Optional GUID As String = "") As Integer
        Return SetDims(Name, eFramePropType.SECTION_T, MatProp, Color, Notes, GUID, T3, T2, TF, TW)
    End Function

    Public Function SetISection(Name As String, MatProp As String, T3 As Double, T2 As Double, TF As Double, TW As Double,
            T2B As Double, TFB As Double, Optional Color As Integer = -1, Optional Notes As String = "",
            Optional GUID As String = "") As Integer
        Return SetDims(Name, eFramePropType.SECTION_I, MatProp, Color, Notes, GUID, T3, T2, TF, TW, T2B, TFB)
    End Function

    Public Function SetGeneral(Name As String, MatProp As String, T3 As Double, T2 As Double, Area As Double, As2 As Double,
            As3 As Double, Torsion As Double, I22 As Double, I33 As Double, S22 As Double, S33 As Double,
            Z22 As Double, Z33 As Double, R22 As Double, R33 As Double, Optional Color As Integer = -1,
            Optional Notes As String = "", Optional GUID As String = "") As Integer
        If Area <= 0 Then Return 1
        Dim r As FramePropRec = Prop(Name, eFramePropType.SECTION_GENERAL, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        r.T3 = T3 : r.T2 = T2 : r.Area = Area : r.As2 = As2 : r.As3 = As3 : r.Torsion = Torsion : r.I22 = I22 : r.I33 = I33
        r.S22 = S22 : r.S33 = S33 : r.Z22 = Z22 : r.Z33 = Z33 : r.R22 = R22 : r.R33 = R33
        Return 0
    End Function

    ''' <summary>The property when it is of type t, with its common outputs; Nothing otherwise.</summary>
    Private Function GetProp(Name As String, t As eFramePropType, ByRef FileName As String, ByRef MatProp As String,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As FramePropRec
        Dim r As FramePropRec = D.FrameProps.Find(Name)
        If r Is Nothing OrElse r.PropType <> t Then Return Nothing
        FileName = r.FileName : MatProp = r.Mat : Color = r.Color : Notes = r.Notes : GUID = r.GUID
        Return r
    End Function

    Public Function GetRectangle(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_RECTANGULAR, FileName, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T3 = r.T3 : T2 = r.T2 : Return 0
    End Function

    Public Function GetCircle(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_CIRCLE, FileName, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T3 = r.T3 : Return 0
    End Function

    Public Function GetPipe(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef TW As Double,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_PIPE, FileName, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T3 = r.T3 : TW = r.Tw : Return 0
    End Function

    Private Function Get4(Name As String, t As eFramePropType, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double,
            ByRef T2 As Double, ByRef TF As Double, ByRef TW As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As FramePropRec
        Dim r As FramePropRec = GetProp(Name, t, FileName, MatProp, Color, Notes, GUID)
        If r IsNot Nothing Then T3 = r.T3 : T2 = r.T2 : TF = r.Tf : TW = r.Tw
        Return r
    End Function

    Public Function GetAngle(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Return If(Get4(Name, eFramePropType.SECTION_ANGLE, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID) Is Nothing, 1, 0)
    End Function

    Public Function GetChannel(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Return If(Get4(Name, eFramePropType.SECTION_CHANNEL, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID) Is Nothing, 1, 0)
    End Function

    Public Function GetTee(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Return If(Get4(Name, eFramePropType.SECTION_T, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID) Is Nothing, 1, 0)
    End Function

    Public Function GetTube(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Return If(Get4(Name, eFramePropType.SECTION_BOX, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID) Is Nothing, 1, 0)
    End Function

    Public Function GetISection(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef T2B As Double, ByRef TFB As Double,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = Get4(Name, eFramePropType.SECTION_I, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T2B = r.T2b : TFB = r.Tfb : Return 0
    End Function

    Public Function GetDblAngle(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef DIS As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = Get4(Name, eFramePropType.SECTION_DBLANGLE, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        DIS = r.Dis : Return 0
    End Function

    Public Function GetDblChannel(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef TF As Double, ByRef TW As Double, ByRef DIS As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = Get4(Name, eFramePropType.SECTION_DBCHANNEL, FileName, MatProp, T3, T2, TF, TW, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        DIS = r.Dis : Return 0
    End Function

    Public Function GetColdC(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef Thickness As Double, ByRef Radius As Double, ByRef LipDepth As Double,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_COLD_C, FileName, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T3 = r.T3 : T2 = r.T2 : Thickness = r.Thick : Radius = r.Radius : LipDepth = r.Lip : Return 0
    End Function

    Public Function GetColdZ(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef Thickness As Double, ByRef Radius As Double, ByRef LipDepth As Double, ByRef LipAngle As Double,
            ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_COLD_Z, FileName, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T3 = r.T3 : T2 = r.T2 : Thickness = r.Thick : Radius = r.Radius : LipDepth = r.Lip : LipAngle = r.LipAngle : Return 0
    End Function

    Public Function GetGeneral(Name As String, ByRef FileName As String, ByRef MatProp As String, ByRef T3 As Double, ByRef T2 As Double,
            ByRef Area As Double, ByRef As2 As Double, ByRef As3 As Double, ByRef Torsion As Double, ByRef I22 As Double,
            ByRef I33 As Double, ByRef S22 As Double, ByRef S33 As Double, ByRef Z22 As Double, ByRef Z33 As Double,
            ByRef R22 As Double, ByRef R33 As Double, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_GENERAL, FileName, MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        T3 = r.T3 : T2 = r.T2 : Area = r.Area : As2 = r.As2 : As3 = r.As3 : Torsion = r.Torsion : I22 = r.I22 : I33 = r.I33
        S22 = r.S22 : S33 = r.S33 : Z22 = r.Z22 : Z33 = r.Z33 : R22 = r.R22 : R33 = r.R33 : Return 0
    End Function

    Public Function GetSDSection(Name As String, ByRef MatProp As String, ByRef NumberItems As Integer, ByRef ShapeName() As String,
            ByRef MyType() As Integer, ByRef DesignType As Integer, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As FramePropRec = GetProp(Name, eFramePropType.SECTION_SD, "", MatProp, Color, Notes, GUID)
        If r Is Nothing Then Return 1
        ShapeName = CType(r.Shapes.Clone(), String()) : MyType = CType(r.ShapeTypes.Clone(), Integer())
        NumberItems = ShapeName.Length : DesignType = r.DesignType : Return 0
    End Function
End Class

Partial Public Class cPropArea
    Inherits cSub
    ''' <summary>1 shell, 2 plane, 3 asolid.</summary>
    Public Overloads Function [GetType](Name As String, ByRef PropType As Integer) As Integer
        Dim r As AreaPropRec = D.AreaProps.Find(Name)
        If r Is Nothing Then Return 1
        PropType = r.PropType : Return 0
    End Function

    Public Function SetShell_1(Name As String, ShellType As Integer, IncludeDrillingDOF As Boolean, MatProp As String,
            MatAng As Double, Thickness As Double, Bending As Double, Optional Color As Integer = -1,
            Optional Notes As String = "", Optional GUID As String = "") As Integer
        If Name = "" OrElse ShellType < 1 OrElse ShellType > 6 OrElse (ShellType <> 6 AndAlso D.Materials.Find(MatProp) Is Nothing) Then Return 1
        Dim r As AreaPropRec = D.AreaProps.GetOrAdd(Name)
        r.PropType = 1 : r.ShellType = ShellType : r.Drilling = IncludeDrillingDOF : r.Mat = MatProp : r.MatAng = MatAng
        r.Thickness = Thickness : r.Bending = Bending : r.Color = Color : r.Notes = Notes : r.GUID = GUID
        Return 0
    End Function

    Public Function GetShell_1(Name As String, ByRef ShellType As Integer, ByRef IncludeDrillingDOF As Boolean, ByRef MatProp As String,
            ByRef MatAng As Double, ByRef Thickness As Double, ByRef Bending As Double, ByRef Color As Integer,
            ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As AreaPropRec = D.AreaProps.Find(Name)
        If r Is Nothing OrElse r.PropType <> 1 Then Return 1
        ShellType = r.ShellType : IncludeDrillingDOF = r.Drilling : MatProp = r.Mat : MatAng = r.MatAng
        Thickness = r.Thickness : Bending = r.Bending : Color = r.Color : Notes = r.Notes : GUID = r.GUID
        Return 0
    End Function

    Public Function GetPlane(Name As String, ByRef MyType As Integer, ByRef MatProp As String, ByRef MatAng As Double, ByRef Thickness As Double,
            ByRef Incompatible As Boolean, ByRef Color As Integer, ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As AreaPropRec = D.AreaProps.Find(Name)
        If r Is Nothing OrElse r.PropType <> 2 Then Return 1
        MyType = r.PlaneType : MatProp = r.Mat : MatAng = r.MatAng : Thickness = r.Thickness : Incompatible = r.Incompatible
        Color = r.Color : Notes = r.Notes : GUID = r.GUID
        Return 0
    End Function

    Public Function SetModifiers(Name As String, ByRef Value() As Double) As Integer
        Dim r As AreaPropRec = D.AreaProps.Find(Name)
        If r Is Nothing OrElse Value Is Nothing OrElse Value.Length < 10 Then Return 1
        r.Modifiers = Value.Take(10).ToArray() : Return 0
    End Function
End Class

Partial Public Class cPropCable
    Inherits cSub
    Public Function GetProp(Name As String, ByRef MatProp As String, ByRef Area As Double, ByRef Color As Integer,
            ByRef Notes As String, ByRef GUID As String) As Integer
        Dim r As CablePropRec = D.CableProps.Find(Name)
        If r Is Nothing Then Return 1
        MatProp = r.Mat : Area = r.Area : Color = r.Color : Notes = r.Notes : GUID = r.GUID : Return 0
    End Function
End Class
