' Loads a library of material definitions from XML files into an array of S_QuickMaterial records.
' ReadFile scans the application folder first and then the user folder, and parses every xml file
' in each folder in sorted order. It makes one forward pass of an XmlReader over each file. Unit
' strings and default flags cascade from control through region, collection and standard down to
' each material element, and one reused S_QuickMaterial is filled and appended when its material
' element closes. A later material with the same region, type, standard and grade replaces an
' earlier one, so user-folder files override application-folder files. After all files are read,
' ManageDefaults and its three helpers reconcile the default-region, default-standard and
' default-material flags across the finished array.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Collections
''' <summary>
''' AutoDual makes COM interop generate a dual class interface, so COM clients can call the public
''' members either through early binding or through late binding.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class cReadMaterialLibrary
#Region "Variable Declarations"
    ''' <summary>
    ''' Path of the file currently being parsed. ReadFile sets it before opening each file, so the
    ''' exceptions thrown from the parse loop and from the validation handler can name that file.
    ''' </summary>
    Private _FileName As String
    Private _UserFilePath As String
    ''' <summary>
    ''' Searched first for material files. It is also the folder where the schema file is looked up,
    ''' so a missing or wrong path skips both the application files and schema validation.
    ''' </summary>
    Private _ApplicationFilePath As String
    Private _ProgramName As String
    ''' <summary>
    ''' ReadFile resets the error count and message array at the start of each file, so after
    ''' ReadFile returns they describe only the most recently opened file. Messages are stored from
    ''' index 1 upward and slot 0 stays empty.
    ''' </summary>
    Private NumberErrors As Integer
    Private ErrorMsg() As String
#End Region
#Region "Properties"
    ''' <summary>
    ''' Folder that is read first. Materials found here can be replaced by matching ones from
    ''' UserFilePath.
    ''' </summary>
    Property ApplicationFilePath() As String
        Set(ByVal value As String)
            _ApplicationFilePath = value
        End Set
        Get
            ApplicationFilePath = _ApplicationFilePath
        End Get
    End Property

    ''' <summary>
    ''' Folder that is read second. Its materials replace matching region, type, standard and grade
    ''' entries that were read from the application folder.
    ''' </summary>
    Property UserFilePath() As String
        Set(ByVal value As String)
            _UserFilePath = value
        End Set
        Get
            UserFilePath = _UserFilePath
        End Get
    End Property

    Property ProgramName() As String
        Set(ByVal value As String)
            _ProgramName = value
        End Set
        Get
            ProgramName = _ProgramName
        End Get
    End Property
#End Region
#Region "Internal Types"
    ''' <summary>
    ''' General properties shared by every material type. ReadFile fills them from weightDensity,
    ''' massDensity, modulusOfElasticity, poissonsRatio and coefficientOfThermalExpansion, whatever
    ''' the material type is.
    ''' </summary>
    Public Structure S_GenMatProps
        Dim w As Double            'Unit weight (mass/volume)
        Dim m As Double            'Mass per unit volume
        Dim e As Double            'Modulus of elasticity
        Dim u As Double            'Poissons ration (Unitless). Often written u or v.
        Dim a As Double            'Coefficient of thermal expansion
        Public Sub Initialize()
            w = 0.0
            m = 0.0
            e = 0.0
            u = 0.0
            a = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Filled only when the current material's type is steel. Fy and Fu come from
    ''' minimumYieldStress and minimumTensileStress, and efy and efu come from effectiveYieldStress
    ''' and effectiveTensileStress.
    ''' </summary>
    Public Structure S_SteelProps
        Dim Fy As Double
        Dim Fu As Double
        Dim efy As Double
        Dim efu As Double
        Dim StrainAtHardening As Double
        Dim StrainAtMaxStress As Double
        Dim StrainAtRupture As Double
        Public Sub Initialize()
            Fy = 0.0
            Fu = 0.0
            efy = 0.0
            efu = 0.0
            StrainAtHardening = 0.0
            StrainAtMaxStress = 0.0
            StrainAtRupture = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Filled only for concrete materials, from compressiveStrength, strainAtfc, strainAtUltimate,
    ''' isLightWeight and shearStrengthReductionFactor.
    ''' </summary>
    Public Structure S_ConcreteProps
        Dim Fc As Double                                    'Specified concrete compressive strength
        Dim StrainAtfc As Double                            'Strain at the specified compressive strength 'added V6.2 for new 13-04 model
        Dim strainUltimate As Double                        'Strain at failure 'added V6.2 for new 13-04 model
        Dim IsLightweight As Boolean
        Dim fcsfactor As Double                             'Shear strength reduction factor 'added V4.5
        Public Sub Initialize()
            Fc = 0.0
            StrainAtfc = 0.0
            strainUltimate = 0.0
            IsLightweight = False
            fcsfactor = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Filled only for aluminum materials. Alloy and the two temper arrays are used through index 0
    ''' alone, so Initialize must have sized them before ReadFile writes to them.
    ''' </summary>
    Public Structure S_AluminumProps
        Dim Fcy As Double        'Compressive yield stress
        Dim Fty As Double        'Tensile yield stress
        Dim Ftu As Double        'Tensile ultimate stress
        Dim Fsu As Double        'Ultimate shear stress
        Dim Type As Integer      'Type of aluminum (cast, extruded, sheet and plate)
        Dim Alloy() As String    'Handle multiple alloys, use 0 based index
        Dim Temperalpha() As String
        Dim Tempernumeric() As String
        Public Sub Initialize()
            Fcy = 0.0
            Fty = 0.0
            Ftu = 0.0
            Fsu = 0.0
            ' A material with no aluminumType element keeps this type of 1.
            Type = 1
            ' ReDim to upper bound 0 gives a one-element array, which makes the direct writes to
            ' Alloy(0), Temperalpha(0) and Tempernumeric(0) in ReadFile valid.
            ReDim Alloy(0)
            ReDim Temperalpha(0)
            ReDim Tempernumeric(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Filled only for cold-formed materials. Fcy comes from minimumYieldStress and Fty from
    ''' minimumTensileStress, the same element names that fill Fy and Fu for steel.
    ''' </summary>
    Public Structure S_ColdFormedProps
        Dim Fcy As Double
        Dim Fty As Double
        Public Sub Initialize()
            Fcy = 0.0
            Fty = 0.0
        End Sub
    End Structure


    ''' <summary>
    ''' Filled only for rebar. efy and efu come from expectedYieldStress and expectedTensileStress,
    ''' and strainUltimate comes from strainAtUltimate.
    ''' </summary>
    Public Structure S_RebarProps
        Dim Fy As Double
        Dim Fu As Double
        Dim efy As Double
        Dim efu As Double
        Dim StrainAtHardening As Double
        Dim strainUltimate As Double
        Public Sub Initialize()
            Fy = 0.0
            Fu = 0.0
            efy = 0.0
            efu = 0.0
            StrainAtHardening = 0.0
            strainUltimate = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Filled only for tendons. Fy and Fu come from the shared minimumYieldStress and
    ''' minimumTensileStress elements.
    ''' </summary>
    Public Structure S_TendonProps
        Dim Fy As Double
        Dim Fu As Double
        Dim sstype As Integer           'Tendon stress-strain type (0=none,1=bilinear,2=Powell)
        Public Sub Initialize()
            Fy = 0.0
            Fu = 0.0
            ' A tendon without a tendonStressStrainCurveType element keeps type 1, which the field
            ' comment above lists as bilinear.
            sstype = 1
        End Sub
    End Structure

    ''' <summary>
    ''' One library entry. Region, Standard, Grade and Name are one-element arrays that are used
    ''' only at index 0. Units and Type hold eUnits and eMatType values as plain integers, and 0
    ''' means no value was resolved.
    ''' </summary>
    Public Structure S_QuickMaterial
        Dim Units As Integer
        Dim Region() As String
        Dim IsDefaultRegion As Boolean
        Dim Type As Integer
        Dim Standard() As String
        Dim IsDefaultStandard As Boolean
        Dim Grade() As String
        Dim Name() As String
        Dim IsDefaultMaterial As Boolean
        Dim GeneralProps As S_GenMatProps
        Dim SteelProps As S_SteelProps
        Dim ConcreteProps As S_ConcreteProps
        Dim AluminumProps As S_AluminumProps
        Dim ColdFormedProps As S_ColdFormedProps
        Dim RebarProps As S_RebarProps
        Dim TendonProps As S_TendonProps
        ''' <summary>
        ''' Initialize allocates fresh arrays with ReDim instead of clearing the old ones. A copy of
        ''' this structure already placed in a collection shares the old arrays, so it keeps its
        ''' Region, Grade and Name values after the working copy is reinitialised.
        ''' </summary>
        Public Sub Initialize()
            Units = 0
            ReDim Region(0)
            IsDefaultRegion = False
            Type = 0
            ReDim Standard(0)
            IsDefaultStandard = False
            ReDim Grade(0)
            ReDim Name(0)
            IsDefaultMaterial = False
            GeneralProps.Initialize()
            SteelProps.Initialize()
            ConcreteProps.Initialize()
            AluminumProps.Initialize()
            ColdFormedProps.Initialize()
            RebarProps.Initialize()
            TendonProps.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Output of ReadFile. NumberQuickMaterials is kept equal to the length of QuickMaterial, and
    ''' the ManageDefaults helpers loop up to that count.
    ''' </summary>
    Public Structure S_QuickMaterialArray
        Dim NumberQuickMaterials As Integer
        Dim QuickMaterial() As S_QuickMaterial
        Public Sub Initialize()
            NumberQuickMaterials = 0
            ' With the count at 0 this is ReDim QuickMaterial(0 To -1), which gives an empty array
            ' of length 0 rather than one element.
            ReDim QuickMaterial(0 To (NumberQuickMaterials - 1))
        End Sub
    End Structure


#End Region
#Region "Enum Declarations"

    ''' <summary>
    ''' Values run from 1 for steel to 8 for MATERIAL_DELETE. ReadFile assigns MATERIAL_DELETE to a
    ''' material whose type text it does not recognise, and such a material is never added to the
    ''' result.
    ''' </summary>
    Enum eMatType
        MATERIAL_STEEL = 1
        MATERIAL_CONCRETE
        MATERIAL_NODESIGN
        MATERIAL_ALUMINUM
        MATERIAL_COLDFORMED
        MATERIAL_REBAR
        MATERIAL_TENDON
        MATERIAL_DELETE
    End Enum

    ''' <summary>
    ''' Each name joins a force unit, a length unit and a temperature letter, numbered 1 to 16.
    ''' ReadFile reaches these values from a lowercased "force length" pair, and the Ton_ entries
    ''' are matched by the text tonf.
    ''' </summary>
    Enum eUnits
        lb_in_F = 1
        lb_ft_F
        kip_in_F
        kip_ft_F
        kN_mm_C
        kN_m_C
        kgf_mm_C
        kgf_m_C
        N_mm_C
        N_m_C
        Ton_mm_C
        Ton_m_C
        kN_cm_C
        kgf_cm_C
        N_cm_C
        Ton_cm_C
    End Enum

#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Parses every material file, fills OutMaterialsArray and returns True when at least one
    ''' material was kept. A file that fails part way contributes the materials it completed before
    ''' the failure, and reading then moves on to the next file.
    ''' </summary>
    Public Function ReadFile(ByRef OutMaterialsArray As S_QuickMaterialArray) As Boolean

        ' Holds boxed copies of the materials in the order they were accepted. A replaced material
        ' is removed and its replacement is appended at the end, and ManageDefaults depends on
        ' this final order.
        Dim colQuickMat As ArrayList = New ArrayList()
        Dim QuickMat As S_QuickMaterial = New S_QuickMaterial
        Dim lengthUnits As String
        Dim forceUnits As String
        Dim IsDefaultRegion As Boolean
        Dim IsDefaultSteel As Boolean
        Dim IsDefaultConcrete As Boolean
        Dim IsDefaultOther As Boolean
        Dim IsDefaultAluminum As Boolean
        Dim IsDefaultColdformed As Boolean
        Dim IsDefaultRebar As Boolean
        Dim IsDefaultMaterial As Boolean
        Dim IsDefaultTendon As Boolean

        ' str and region hold the names of the current standard and region. regiontemp,
        ' bstocktemp, cstocktemp and stemp hold the lengthUnits text at region, collection,
        ' standard and material level, and regiondef, bstockdef, cstockdef and sdef hold the
        ' forceUnits text at the same levels.
        Dim str As String
        Dim sdef As String
        Dim stemp As String
        Dim region As String
        Dim regiondef As String
        Dim regiontemp As String
        Dim bstockdef As String
        Dim bstocktemp As String
        Dim cstockdef As String
        Dim cstocktemp As String

        Dim schemasett As XmlSchemaSet = New XmlSchemaSet()
        Dim OverallSuccess As Boolean = False
        Dim ix As Integer
        ' Pass 0 reads ApplicationFilePath and pass 1 reads UserFilePath. A later duplicate
        ' replaces an earlier one, so the user folder's version of a material wins.
        For ix = 0 To 1 'search app folder first, then user folder, allows user to overwrite files
            Dim xmlDir As String
            If ix = 0 Then
                xmlDir = ApplicationFilePath
            Else
                xmlDir = UserFilePath
            End If
            ' A folder that does not exist is passed over without error. If neither folder exists,
            ' no material is collected and ReadFile returns False.
            If Directory.Exists(xmlDir) Then
                'Open all the XML files in the   folder 

                Dim MyFiles() As String
                ' The search pattern can also return names whose extension only begins with xml.
                ' The loop below keeps only names that end in xml, in any letter case.
                MyFiles = Directory.GetFiles(xmlDir, "*.XML")
                Dim MySmallList As ArrayList = New ArrayList()
                Dim fsname As String
                For Each fsname In MyFiles
                    If fsname.ToLower().EndsWith("xml") Then
                        MySmallList.Add(fsname)
                    End If
                Next
                MyFiles = CType(MySmallList.ToArray(GetType(String)), String())
                ' Sorting fixes the processing order within a folder. Among files in the same
                ' folder, the one that sorts last supplies the surviving copy of a duplicated
                ' material.
                Array.Sort(MyFiles)
                Dim FileName As String
                For Each FileName In MyFiles
                    _FileName = FileName
                    ' Each file is read inside its own Try. A schema error, an unknown element or
                    ' content that cannot be converted throws out of the loop and ends this file
                    ' only, while materials already added from it stay in colQuickMat.
                    Try
                        ' Every piece of cascading state is reset per file, so units, names and
                        ' default flags from one file never carry into the next.
                        QuickMat.Initialize()
                        region = ""
                        str = ""
                        lengthUnits = ""
                        regiontemp = ""
                        bstocktemp = ""
                        cstocktemp = ""
                        stemp = ""
                        forceUnits = ""
                        regiondef = ""
                        bstockdef = ""
                        cstockdef = ""
                        sdef = ""
                        IsDefaultRegion = False
                        IsDefaultSteel = False
                        IsDefaultConcrete = False
                        IsDefaultOther = False
                        IsDefaultAluminum = False
                        IsDefaultColdformed = False
                        IsDefaultRebar = False
                        IsDefaultMaterial = False
                        IsDefaultTendon = False
                        ' A one-element array with an empty slot 0, which ValidationCallBackThrows
                        ' extends by one slot for each error.
                        NumberErrors = 0
                        ReDim ErrorMsg(0 To NumberErrors)
                        ' The schema set is rebuilt for each file. The schema is added under its
                        ' target namespace only when the schema file exists in the application
                        ' folder.
                        schemasett = New XmlSchemaSet()
                        If File.Exists(System.IO.Path.Combine(_ApplicationFilePath, "ZenleLixMaterialLibrary.xsd")) Then
                            schemasett.Add("http://www.materiallibrary.example", _
                                           System.IO.Path.Combine(_ApplicationFilePath, "ZenleLixMaterialLibrary.xsd"))
                        End If

                        Dim settings As XmlReaderSettings = New XmlReaderSettings()
                        settings.ValidationType = ValidationType.Schema
                        settings.Schemas = schemasett
                        ' Validation errors are routed to a handler that records the message and
                        ' throws. The first schema error therefore stops this file, and the
                        ' per-file Catch takes over.
                        AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBackThrows
                        ' Using disposes the reader, and so closes the file, even when the loop is
                        ' left by an exception.
                        Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(_FileName, settings)
                            ' A value read below already leaves the reader on the next node, so the
                            ' loop reads on only while the reader is still where the checks found it.
                            Dim Here As IXmlLineInfo = CType(reader, IXmlLineInfo)
                            ' Line and Pos record where the previous pass found the reader.
                            ' Starting them at 0 lets the first test fall through to reader.Read()
                            ' when the fresh reader reports no position.
                            Dim Line As Integer = 0
                            Dim Pos As Integer = 0
                            While (Here.LineNumber <> Line OrElse Here.LinePosition <> Pos OrElse reader.Read())
                                ' MoveToContent skips whitespace, comments, processing
                                ' instructions and the XML declaration, so the checks below see an
                                ' element, an end tag or text.
                                reader.MoveToContent()
                                Line = Here.LineNumber
                                Pos = Here.LinePosition
                                If reader.NodeType = XmlNodeType.Element Then
                                    ' StrComp with CompareMethod.Text ignores case, so the lowered
                                    ' element name still matches mixed-case literals such as
                                    ' propertyFile. The empty branches accept wrapper and
                                    ' descriptive elements without storing anything, which keeps
                                    ' them out of the final Else that throws.
                                    If 0 = StrComp("propertyFile", reader.Name.ToLower(), CompareMethod.Text) Then
                                    ElseIf 0 = StrComp("control", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' control supplies the file-wide default units that every
                                        ' region falls back to.
                                        Dim att9 As Boolean = reader.HasAttributes
                                        If att9 Then
                                            ' MoveToNextAttribute moves the reader onto each
                                            ' attribute in turn, and ReadContentAsString then
                                            ' returns that attribute's value.
                                            While reader.MoveToNextAttribute()
                                                If 0 = StrComp("lengthUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    lengthUnits = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("forceUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    forceUnits = reader.ReadContentAsString()
                                                End If
                                            End While
                                        End If
                                    ElseIf 0 = StrComp("fileID", reader.Name.ToLower(), CompareMethod.Text) Then
                                    ElseIf 0 = StrComp("fileVersion", reader.Name.ToLower(), CompareMethod.Text) Then
                                    ElseIf 0 = StrComp("fileDescription", reader.Name.ToLower(), CompareMethod.Text) Then
                                    ElseIf 0 = StrComp("region", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' Starts a region: it sets the region name carried by
                                        ' every material inside it, its default-region flag and
                                        ' its own units.
                                        Dim att9 As Boolean = reader.HasAttributes
                                        If att9 Then
                                            While reader.MoveToNextAttribute()
                                                If 0 = StrComp("name", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    region = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("lengthUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    regiontemp = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("forceUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    regiondef = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("isdefault", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    ' ReadContentAsBoolean accepts the XML Schema forms
                                                    ' true, false, 1 and 0. Any other text throws and
                                                    ' abandons the file.
                                                    IsDefaultRegion = reader.ReadContentAsBoolean()
                                                End If
                                            End While
                                        End If
                                        ' Units left empty at region level inherit the control
                                        ' values. For example, control lengthUnits="m" with a
                                        ' region that gives only forceUnits="kN" leaves regiontemp
                                        ' as m and regiondef as kN.
                                        If regiontemp.Length = 0 Then regiontemp = lengthUnits
                                        If regiondef.Length = 0 Then regiondef = forceUnits
                                    ElseIf 0 = StrComp("collection", reader.Name.ToLower(), CompareMethod.Text) Then
                                        Dim att9 As Boolean = reader.HasAttributes
                                        If att9 Then
                                            While reader.MoveToNextAttribute()
                                                If 0 = StrComp("type", reader.Name.ToLower(), CompareMethod.Text) Then
                                                ElseIf 0 = StrComp("lengthUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    bstocktemp = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("forceUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    bstockdef = reader.ReadContentAsString()
                                                End If
                                            End While
                                        End If
                                        ' A collection with no units of its own inherits the
                                        ' enclosing region's values, which were already resolved
                                        ' from control.
                                        If bstocktemp.Length = 0 Then bstocktemp = regiontemp
                                        If bstockdef.Length = 0 Then bstockdef = regiondef
                                    ElseIf 0 = StrComp("standard", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' A standard names the set its materials belong to and
                                        ' carries one default flag per material type. A material
                                        ' reads the flag that matches its own type.
                                        Dim att9 As Boolean = reader.HasAttributes
                                        If att9 Then
                                            While reader.MoveToNextAttribute()
                                                If 0 = StrComp("name", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    str = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("lengthUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    cstocktemp = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("forceUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    cstockdef = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("isDefaultSteel", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultSteel = reader.ReadContentAsBoolean()
                                                ElseIf 0 = StrComp("isDefaultConcrete", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultConcrete = reader.ReadContentAsBoolean()
                                                ElseIf 0 = StrComp("isDefaultOther", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultOther = reader.ReadContentAsBoolean()
                                                ElseIf 0 = StrComp("isDefaultAluminum", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultAluminum = reader.ReadContentAsBoolean()
                                                ElseIf 0 = StrComp("isDefaultColdformed", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultColdformed = reader.ReadContentAsBoolean()
                                                ElseIf 0 = StrComp("isDefaultRebar", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultRebar = reader.ReadContentAsBoolean()
                                                ElseIf 0 = StrComp("isDefaultTendon", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultTendon = reader.ReadContentAsBoolean()
                                                End If
                                            End While
                                        End If
                                        ' A standard without units takes the collection's values,
                                        ' so every level is already filled by the time a material
                                        ' looks at it.
                                        If (cstocktemp.Length = 0) Then cstocktemp = bstocktemp
                                        If (cstockdef.Length = 0) Then cstockdef = bstockdef
                                    ElseIf 0 = StrComp("material", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' The type attribute decides which property structure the
                                        ' child elements below fill. This works because attributes
                                        ' are read before any child element is met.
                                        Dim att9 As Boolean = reader.HasAttributes
                                        If att9 Then
                                            While reader.MoveToNextAttribute()
                                                If 0 = StrComp("type", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    ' The type text is lowercased, so Steel, STEEL and
                                                    ' steel all match the literals below exactly.
                                                    Dim nextStr = reader.ReadContentAsString().ToLower()
                                                    If nextStr = "steel" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_STEEL)
                                                        ' IsDefaultStandard is set only when the enclosing
                                                        ' standard flags this type. For example,
                                                        ' isDefaultConcrete="true" marks that standard's
                                                        ' concrete materials but not its steel ones.
                                                        If (IsDefaultSteel) Then QuickMat.IsDefaultStandard = True
                                                    ElseIf nextStr = "concrete" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_CONCRETE)
                                                        If (IsDefaultConcrete) Then QuickMat.IsDefaultStandard = True
                                                    ElseIf nextStr = "other" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_NODESIGN)
                                                        If (IsDefaultOther) Then QuickMat.IsDefaultStandard = True
                                                    ElseIf nextStr = "aluminum" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM)
                                                        If (IsDefaultAluminum) Then QuickMat.IsDefaultStandard = True
                                                    ElseIf nextStr = "coldformed" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_COLDFORMED)
                                                        If (IsDefaultColdformed) Then QuickMat.IsDefaultStandard = True
                                                    ElseIf nextStr = "rebar" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_REBAR)
                                                        If (IsDefaultRebar) Then QuickMat.IsDefaultStandard = True
                                                    ElseIf nextStr = "tendon" Then
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_TENDON)
                                                        If (IsDefaultTendon) Then QuickMat.IsDefaultStandard = True
                                                    Else
                                                        ' An unrecognised type is still parsed to its end
                                                        ' tag, but it is dropped there instead of being
                                                        ' stored.
                                                        QuickMat.Type = CInt(eMatType.MATERIAL_DELETE)
                                                    End If
                                                ElseIf 0 = StrComp("grade", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    ' Writing to index 0 depends on Initialize having
                                                    ' allocated the one-element Grade and Name arrays.
                                                    QuickMat.Grade(0) = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("name", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    QuickMat.Name(0) = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("lengthUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    stemp = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("forceUnits", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    sdef = reader.ReadContentAsString()
                                                ElseIf 0 = StrComp("isDefault", reader.Name.ToLower(), CompareMethod.Text) Then
                                                    IsDefaultMaterial = reader.ReadContentAsBoolean()
                                                End If
                                            End While
                                        End If

                                        ' A single fallback step to the standard level reaches the
                                        ' control values when needed, because each enclosing level
                                        ' has already inherited from its parent.
                                        If stemp.Length = 0 Then stemp = cstocktemp
                                        If sdef.Length = 0 Then sdef = cstockdef
                                        ' The key is force first, then length, both lowercased.
                                        ' For example, a material without units inside a standard
                                        ' that resolved forceUnits kN and lengthUnits m gives "kn
                                        ' m", which sets kN_m_C, value 6.
                                        Select Case sdef.ToLower() + " " + stemp.ToLower()
                                            Case "lb in"
                                                QuickMat.Units = CInt(eUnits.lb_in_F)
                                            Case "lb ft"
                                                QuickMat.Units = CInt(eUnits.lb_ft_F)
                                            Case "kip in"
                                                QuickMat.Units = CInt(eUnits.kip_in_F)
                                            Case "kip ft"
                                                QuickMat.Units = CInt(eUnits.kip_ft_F)
                                            Case "kn mm"
                                                QuickMat.Units = CInt(eUnits.kN_mm_C)
                                            Case "kn m"
                                                QuickMat.Units = CInt(eUnits.kN_m_C)
                                            Case "kgf mm"
                                                QuickMat.Units = CInt(eUnits.kgf_mm_C)
                                            Case "kgf m"
                                                QuickMat.Units = CInt(eUnits.kgf_m_C)
                                            Case "n mm"
                                                QuickMat.Units = CInt(eUnits.N_mm_C)
                                            Case "n m"
                                                QuickMat.Units = CInt(eUnits.N_m_C)
                                            Case "tonf mm"
                                                QuickMat.Units = CInt(eUnits.Ton_mm_C)
                                            Case "tonf m"
                                                QuickMat.Units = CInt(eUnits.Ton_m_C)
                                            Case "kn cm"
                                                QuickMat.Units = CInt(eUnits.kN_cm_C)
                                            Case "kgf cm"
                                                QuickMat.Units = CInt(eUnits.kgf_cm_C)
                                            Case "n cm"
                                                QuickMat.Units = CInt(eUnits.N_cm_C)
                                            Case "tonf cm"
                                                QuickMat.Units = CInt(eUnits.Ton_cm_C)
                                            ' An unmatched pair, including both units missing,
                                            ' leaves Units at 0. The test at the material end tag
                                            ' then drops that material.
                                            Case Else
                                                QuickMat.Units = 0
                                        End Select
                                    ElseIf 0 = StrComp("weightDensity", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' ReadElementContentAsDouble converts the text, moves past
                                        ' the end tag and leaves the reader on the following node,
                                        ' the case that the loop condition handles. Text that is
                                        ' not a number throws and abandons the file.
                                        QuickMat.GeneralProps.w = reader.ReadElementContentAsDouble
                                    ElseIf 0 = StrComp("massDensity", reader.Name.ToLower(), CompareMethod.Text) Then
                                        QuickMat.GeneralProps.m = reader.ReadElementContentAsDouble
                                    ElseIf 0 = StrComp("modulusOfElasticity", reader.Name.ToLower(), CompareMethod.Text) Then
                                        QuickMat.GeneralProps.e = reader.ReadElementContentAsDouble
                                    ElseIf 0 = StrComp("poissonsRatio", reader.Name.ToLower(), CompareMethod.Text) Then
                                        QuickMat.GeneralProps.u = reader.ReadElementContentAsDouble
                                    ElseIf 0 = StrComp("coefficientOfThermalExpansion", reader.Name.ToLower(), CompareMethod.Text) Then
                                        QuickMat.GeneralProps.a = reader.ReadElementContentAsDouble
                                    ElseIf 0 = StrComp("minimumYieldStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' minimumYieldStress is shared by several types and routed
                                        ' by the current type. For any other type the value is not
                                        ' read: the reader stays on the element, the loop then
                                        ' reads its text node, and that node matches neither
                                        ' branch.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.Fy = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_COLDFORMED) Then
                                            QuickMat.ColdFormedProps.Fcy = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_REBAR) Then
                                            QuickMat.RebarProps.Fy = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_TENDON) Then
                                            QuickMat.TendonProps.Fy = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("minimumTensileStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' Steel stores this value as Fu, cold-formed as Fty, and
                                        ' rebar and tendon as Fu of their own structures.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.Fu = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_COLDFORMED) Then
                                            QuickMat.ColdFormedProps.Fty = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_REBAR) Then
                                            QuickMat.RebarProps.Fu = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_TENDON) Then
                                            QuickMat.TendonProps.Fu = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("effectiveYieldStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' effectiveYieldStress and effectiveTensileStress are kept
                                        ' only for steel. Rebar takes the equivalent values from
                                        ' expectedYieldStress and expectedTensileStress further
                                        ' down.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.efy = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("effectiveTensileStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.efu = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("strainAtHardening", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' strainAtHardening goes to the steel or rebar structure,
                                        ' whichever matches the current type.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.StrainAtHardening = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_REBAR) Then
                                            QuickMat.RebarProps.StrainAtHardening = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("strainAtMaxStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.StrainAtMaxStress = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("strainAtRupture", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_STEEL) Then
                                            QuickMat.SteelProps.StrainAtRupture = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("compressiveStrength", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' The concrete elements are stored only when the current
                                        ' material's type is concrete.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_CONCRETE) Then
                                            QuickMat.ConcreteProps.Fc = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("strainAtfc", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_CONCRETE) Then
                                            QuickMat.ConcreteProps.StrainAtfc = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("strainAtUltimate", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' strainAtUltimate fills strainUltimate for both concrete
                                        ' and rebar.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_CONCRETE) Then
                                            QuickMat.ConcreteProps.strainUltimate = reader.ReadElementContentAsDouble
                                        ElseIf QuickMat.Type = CInt(eMatType.MATERIAL_REBAR) Then
                                            QuickMat.RebarProps.strainUltimate = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("isLightWeight", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_CONCRETE) Then
                                            QuickMat.ConcreteProps.IsLightweight = reader.ReadElementContentAsBoolean
                                        End If
                                    ElseIf 0 = StrComp("shearStrengthReductionFactor", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_CONCRETE) Then
                                            QuickMat.ConcreteProps.fcsfactor = reader.ReadElementContentAsDouble
                                        End If
                                        '''''''''''''''''''''''''''''
                                        'Aluminum Properties - START
                                        '''''''''''''''''''''''''''''
                                    ElseIf 0 = StrComp("compressiveYieldStrength", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' The aluminum elements are stored only when the current
                                        ' material's type is aluminum.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            QuickMat.AluminumProps.Fcy = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("tensileYieldStrength", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            QuickMat.AluminumProps.Fty = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("tensileUltimateStrength", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            QuickMat.AluminumProps.Ftu = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("shearUltimateStrength", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            QuickMat.AluminumProps.Fsu = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("aluminumType", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            ' ReadElementContentAsInt throws on text that is not
                                            ' an integer, which abandons the file like any other
                                            ' conversion error.
                                            QuickMat.AluminumProps.Type = CInt(reader.ReadElementContentAsInt)
                                        End If
                                    ElseIf 0 = StrComp("aluminumAlloy", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            ' Only index 0 is written, so a second aluminumAlloy
                                            ' element in the same material replaces the first.
                                            QuickMat.AluminumProps.Alloy(0) = reader.ReadElementContentAsString
                                        End If
                                    ElseIf 0 = StrComp("temperDesignationAlpha", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            QuickMat.AluminumProps.Temperalpha(0) = reader.ReadElementContentAsString
                                        End If
                                    ElseIf 0 = StrComp("temperDesignationNumeric", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_ALUMINUM) Then
                                            QuickMat.AluminumProps.Tempernumeric(0) = reader.ReadElementContentAsString
                                        End If
                                        '''''''''''''''''''''''''''''''''''
                                        'Aluminum Properties - Completed
                                        '''''''''''''''''''''''''''''''''''
                                    ElseIf 0 = StrComp("expectedYieldStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' The expected stresses fill efy and efu of the rebar
                                        ' structure.
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_REBAR) Then
                                            QuickMat.RebarProps.efy = reader.ReadElementContentAsDouble
                                        End If
                                    ElseIf 0 = StrComp("expectedTensileStress", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_REBAR) Then
                                            QuickMat.RebarProps.efu = reader.ReadElementContentAsDouble
                                        End If
                                        '''''''''''''''''
                                        'Tendon Properties
                                        '''''''''''''''''
                                    ElseIf 0 = StrComp("tendonStressStrainCurveType", reader.Name.ToLower(), CompareMethod.Text) Then
                                        If QuickMat.Type = CInt(eMatType.MATERIAL_TENDON) Then
                                            ' Converted as an integer, so text that is not a whole
                                            ' number throws and ends reading of the file.
                                            QuickMat.TendonProps.sstype = CInt(reader.ReadElementContentAsInt)
                                        End If
                                    Else
                                        'this is an invalid data item
                                        Throw New XmlException("Invalid node, " + reader.Name.ToLower() + " , in XML file: " + _FileName)
                                    End If
                                ElseIf reader.NodeType = XmlNodeType.EndElement Then
                                    ' On each closing tag, the state owned by that level is
                                    ' completed or cleared, so sibling elements start from their
                                    ' parent's values.
                                    If 0 = StrComp("material", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' A material is kept only when its type was recognised and
                                        ' its unit pair resolved to a nonzero eUnits value.
                                        If QuickMat.Type <> CInt(eMatType.MATERIAL_DELETE) AndAlso QuickMat.Units > 0 Then
                                            'assign the leftovers
                                            QuickMat.Region(0) = region
                                            ' Region name, default-region flag, standard name and
                                            ' the material's own default flag come from
                                            ' surrounding state, so they are copied in only when
                                            ' the material closes.
                                            QuickMat.IsDefaultRegion = IsDefaultRegion
                                            QuickMat.Standard(0) = str
                                            QuickMat.IsDefaultMaterial = IsDefaultMaterial
                                            ' Look for existing entry for overwriting
                                            Dim arIndex As Integer
                                            Dim delList As ArrayList = New ArrayList()
                                            ' Matches are found by case-insensitive comparison of
                                            ' region, standard and grade together with an equal
                                            ' type, while Name is not compared. A material with
                                            ' the same grade but a different name therefore still
                                            ' replaces the earlier entry.
                                            For arIndex = 0 To colQuickMat.Count - 1 Step 1
                                                Dim myQuickMat As S_QuickMaterial = CType(colQuickMat(arIndex), S_QuickMaterial)
                                                If 0 = StrComp(myQuickMat.Region(0), QuickMat.Region(0), CompareMethod.Text) Then
                                                    If CType(colQuickMat(arIndex), S_QuickMaterial).Type = QuickMat.Type Then
                                                        Dim myQuickMat2 As S_QuickMaterial = CType(colQuickMat(arIndex), S_QuickMaterial)
                                                        If 0 = StrComp(myQuickMat2.Standard(0), QuickMat.Standard(0), CompareMethod.Text) Then
                                                            Dim myQuickMat3 As S_QuickMaterial = CType(colQuickMat(arIndex), S_QuickMaterial)
                                                            If 0 = StrComp(myQuickMat3.Grade(0), QuickMat.Grade(0), CompareMethod.Text) Then
                                                                ' Existing material will be re-written (overwrite internal or "default", or user modified internal materials)
                                                                delList.Add(arIndex)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                            ' Remove duplicate
                                            Dim delIndex As Integer
                                            ' A matching earlier entry is removed before the new
                                            ' one is appended, so the replacement moves to the end
                                            ' of the collection.
                                            For delIndex = 0 To delList.Count - 1 Step 1
                                                colQuickMat.RemoveAt(CType(delList(delIndex), Integer))
                                            Next
                                            'Add the individual bit to the collection
                                            colQuickMat.Add(QuickMat)
                                        End If
                                        'despose the individual bit
                                        QuickMat.Initialize()
                                        ' Add stored a boxed copy that shares the arrays, and the
                                        ' Initialize call just above gives the working copy new
                                        ' arrays, so the stored entry keeps its strings. Clearing
                                        ' the material-level units makes the next material inherit
                                        ' from its standard again.
                                        stemp = ""
                                        sdef = ""
                                        IsDefaultMaterial = False
                                    ElseIf 0 = StrComp("standard", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' cleared, so the next standard inherits from its own collection
                                        cstocktemp = ""
                                        cstockdef = ""
                                        ' Clearing the per-type default flags stops a following
                                        ' standard's materials from inheriting the previous
                                        ' standard's defaults.
                                        IsDefaultSteel = False
                                        IsDefaultConcrete = False
                                        IsDefaultOther = False
                                        IsDefaultAluminum = False
                                        IsDefaultColdformed = False
                                        IsDefaultRebar = False
                                        IsDefaultTendon = False
                                    ElseIf 0 = StrComp("collection", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' cleared, so the next collection inherits from its own region
                                        bstocktemp = ""
                                        bstockdef = ""
                                    ElseIf 0 = StrComp("region", reader.Name.ToLower(), CompareMethod.Text) Then
                                        ' cleared, so the next region inherits from the control
                                        regiontemp = ""
                                        regiondef = ""
                                        ' Clearing the flag stops a region that follows, and does
                                        ' not mark itself default, from inheriting this region's
                                        ' default status.
                                        IsDefaultRegion = False
                                    End If
                                End If
                                ' From the attributes read above back to their element
                                reader.MoveToElement()
                            End While
                        End Using
                    Catch ex As Exception
                    End Try
                Next
            End If


        Next
        ' ArrayList.ToArray with the structure type unboxes every entry into a typed array, in
        ' collection order.
        OutMaterialsArray.QuickMaterial = CType(colQuickMat.ToArray(GetType(S_QuickMaterial)), S_QuickMaterial())
        ' Counting the array makes NumberQuickMaterials equal its length, the bound that the
        ' ManageDefaults helpers loop to.
        OutMaterialsArray.NumberQuickMaterials = System.Linq.Enumerable.Count(Of S_QuickMaterial)(OutMaterialsArray.QuickMaterial)
        ' Defaults are reconciled only after all files are merged, so the flags describe the final
        ' set of entries rather than one file.
        ManageDefaults(OutMaterialsArray)
        ' Success means at least one material survived. A run in which every file failed, or no
        ' folder existed, returns False.
        If OutMaterialsArray.NumberQuickMaterials > 0 Then
            OverallSuccess = True 'yipee!
        End If
        If NumberErrors > 0 Then
        End If
        Return OverallSuccess
    End Function
    ''' <summary>
    ''' Scans the merged array in order. It collects the default region and applies the standard and
    ''' material defaults straight away, and applies the default region once at the end.
    ''' </summary>
    Private Sub ManageDefaults(ByRef OutMaterialsArray As S_QuickMaterialArray)
        Dim defaultRegion As String = ""
        Dim defaultStandardForRegion As String = ""
        Dim defaultRegionForStandard As String = ""
        Dim materialType As Integer = 0
        Dim defaultMaterialForType As String = ""
        Dim defaultMaterialStandardForType As String = ""
        Dim entriesRead As Integer
        For entriesRead = 0 To OutMaterialsArray.NumberQuickMaterials - 1
            If OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultRegion = True Then
                ' The region is only remembered and applied after the loop, so among several
                ' entries flagged as default region, the last one in array order wins.
                defaultRegion = OutMaterialsArray.QuickMaterial(entriesRead).Region(0).ToLower()
            End If
            If OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultStandard = True Then
                materialType = OutMaterialsArray.QuickMaterial(entriesRead).Type
                defaultRegionForStandard = OutMaterialsArray.QuickMaterial(entriesRead).Region(0).ToLower()
                defaultStandardForRegion = OutMaterialsArray.QuickMaterial(entriesRead).Standard(0).ToLower()
                ' The call rewrites IsDefaultStandard for every entry of the same region and type,
                ' later ones included. A later entry flagged for a different standard is therefore
                ' cleared before the loop reaches it, and the first flagged standard in array
                ' order wins.
                SetDefaultStandardForRegionAndType(OutMaterialsArray, defaultRegionForStandard, materialType, defaultStandardForRegion)
            End If
            If OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultMaterial = True Then
                materialType = OutMaterialsArray.QuickMaterial(entriesRead).Type
                defaultRegionForStandard = OutMaterialsArray.QuickMaterial(entriesRead).Region(0).ToLower()
                defaultMaterialStandardForType = OutMaterialsArray.QuickMaterial(entriesRead).Standard(0).ToLower()
                defaultMaterialForType = LCase(OutMaterialsArray.QuickMaterial(entriesRead).Grade(0))
                ' As with standards, the call clears conflicting later flags in the same region,
                ' standard and type. The first flagged grade in array order remains the default
                ' material.
                SetDefaultMaterialForTypeInStandard(OutMaterialsArray, _
                                             defaultRegionForStandard, defaultMaterialStandardForType, _
                                             materialType, defaultMaterialForType)
            End If

        Next

        ' Runs last, so every entry's IsDefaultRegion ends up true exactly when its region equals
        ' the remembered one, ignoring case.
        SetDefaultRegion(OutMaterialsArray, defaultRegion)
    End Sub
    ''' <summary>
    ''' Overwrites IsDefaultRegion on every entry, so only entries whose region matches
    ''' defaultRegion, compared without regard to case, stay flagged.
    ''' </summary>
    Private Sub SetDefaultRegion(ByRef OutMaterialsArray As S_QuickMaterialArray, ByVal defaultRegion As String)
        Dim entriesRead As Integer
        For entriesRead = 0 To OutMaterialsArray.NumberQuickMaterials - 1
            If 0 = StrComp(defaultRegion, OutMaterialsArray.QuickMaterial(entriesRead).Region(0).ToLower(), CompareMethod.Text) Then
                OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultRegion = True
            Else
                OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultRegion = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Touches only entries with the given region and type. Among those, it flags the matching
    ''' standard as default and clears the flag on all others, while entries of other regions or
    ''' types keep their flags.
    ''' </summary>
    Private Sub SetDefaultStandardForRegionAndType(ByRef OutMaterialsArray As S_QuickMaterialArray, ByVal region As String, ByVal materialType As Integer, ByVal defaultStandardForRegion As String)

        Dim entriesRead As Integer
        For entriesRead = 0 To OutMaterialsArray.NumberQuickMaterials - 1


            If 0 = StrComp(region, OutMaterialsArray.QuickMaterial(entriesRead).Region(0).ToLower(), CompareMethod.Text) Then
                If (OutMaterialsArray.QuickMaterial(entriesRead).Type = materialType) Then
                    If 0 = StrComp(defaultStandardForRegion, OutMaterialsArray.QuickMaterial(entriesRead).Standard(0).ToLower(), CompareMethod.Text) Then
                        OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultStandard = True
                    Else
                        OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultStandard = False
                    End If
                End If
            End If


        Next

    End Sub
    ''' <summary>
    ''' Touches only entries that share the region, standard and type. Among those, it flags the
    ''' matching grade as default material and clears the flag on the rest.
    ''' </summary>
    Private Sub SetDefaultMaterialForTypeInStandard(ByRef OutMaterialsArray As S_QuickMaterialArray, ByVal region As String, ByVal standard As String, ByVal materialType As Integer, ByVal defaultMaterialForType As String)

        Dim entriesRead As Integer
        For entriesRead = 0 To OutMaterialsArray.NumberQuickMaterials - 1


            If 0 = StrComp(region, OutMaterialsArray.QuickMaterial(entriesRead).Region(0).ToLower(), CompareMethod.Text) Then
                If 0 = StrComp(standard, OutMaterialsArray.QuickMaterial(entriesRead).Standard(0).ToLower(), CompareMethod.Text) Then
                    If (OutMaterialsArray.QuickMaterial(entriesRead).Type = materialType) Then
                        ' defaultMaterialForType arrives already lowercased by ManageDefaults, so
                        ' lowering the grade here makes the equality test ignore case.
                        If (LCase(OutMaterialsArray.QuickMaterial(entriesRead).Grade(0)) = defaultMaterialForType) Then
                            OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultMaterial = True
                        Else
                            OutMaterialsArray.QuickMaterial(entriesRead).IsDefaultMaterial = False
                        End If
                    End If
                End If
            End If


        Next

    End Sub
    ''' <summary>
    ''' Copies the array into an ArrayList, removes the entry at the given index and writes the
    ''' shorter array back into OutMaterialsArray.QuickMaterial.
    ''' </summary>
    Private Sub RemoveBadMaterial(ByRef OutMaterialsArray As S_QuickMaterialArray, ByVal indexToBeRemoved As Integer)
        'this method should never really be called. It is a last ditch effort 
        'to hack out an isolated XSD Schema Test Suite Failure.
        Dim myList As ArrayList = New ArrayList(OutMaterialsArray.QuickMaterial)
        myList.RemoveAt(indexToBeRemoved)
        OutMaterialsArray.QuickMaterial = CType(myList.ToArray(GetType(S_QuickMaterial)), S_QuickMaterial())
    End Sub
    ''' <summary>
    ''' Records each validation message at the next index of ErrorMsg and lets reading continue, so
    ''' all of a file's schema problems can be collected.
    ''' </summary>
    Private Sub ValidationCallBack(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        NumberErrors = NumberErrors + 1
        ReDim Preserve ErrorMsg(0 To NumberErrors)
        ErrorMsg(NumberErrors) = e.Message
    End Sub
    ''' <summary>
    ''' Records the message the same way, then throws so the current file stops at its first schema
    ''' error.
    ''' </summary>
    Private Sub ValidationCallBackThrows(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        NumberErrors = NumberErrors + 1
        ReDim Preserve ErrorMsg(0 To NumberErrors)
        ErrorMsg(NumberErrors) = e.Message
        ' The exception leaves through the reader into ReadFile's per-file Catch, which moves on
        ' to the next file. The message recorded just above stays in ErrorMsg.
        Throw New XmlException("A validation error occurred in XML file: " + _FileName)
    End Sub
#End Region

End Class
