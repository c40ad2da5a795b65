' Holds a structural model in memory: a Model object with scalar settings and many indexed
' collections, plus small record classes (Mtemp, Options, Perset, Pgrup, Plate, Sect) that fill
' some of those collections. Each collection in Model is an array that starts with one slot at
' index 0, paired with a separate integer counter. The indexed setter grows the array on demand
' with ReDim Preserve, but the getter does not, so an index past the current upper bound must be
' written before it can be read. Nothing updates the counters automatically, so whatever fills the
' model must set each NumberOf property itself. The record classes only hold fields, apart from
' the fixed-size indexed arrays in Perset, Plate and Sect.
Option Explicit On

Namespace StruCAD3D
''' <summary>
''' Every list in the model is stored as an array plus a separate count. Each array begins with
''' exactly one element, and New puts a default value or object in element 0 while setting the count
''' to 0, so an empty list still has a populated slot 0. The indexed setters extend an array when
''' asked to write past its end, but the getters never do, and no setter touches the count. A loader
''' must therefore set both the elements and the matching NumberOf property.
''' </summary>
Public Class Model
    Private m_title As String
    ''' <summary>
    ''' The single settings objects (m_options, m_ldopt, m_uniti, m_dynopt, m_tmpopt) are all
    ''' created in New, so their getters return an object rather than Nothing unless a caller
    ''' assigns Nothing through a setter.
    ''' </summary>
    Private m_options As Options
    Private m_ldopt As Ldopt
    Private m_uniti As Uniti
    ''' <summary>
    ''' New String(0) {} gives a one-element array with upper bound 0, not an empty array. Every
    ''' collection field below uses the same form, which is what lets New assign index 0 without a
    ''' ReDim.
    ''' </summary>
    Private m_dlcases() As String = New String(0) {}
    ''' <summary>
    ''' Unlike the other counters, New never assigns this one. It keeps the Integer default of 0, so
    ''' the outcome is the same.
    ''' </summary>
    Private m_numberOfDlcases As Integer
    Private m_dynopt As Dynopt
    Private m_tmpopt As Tmpopt
    Private m_seclibs() As String = New String(0) {}
    Private m_numberOfSeclibs As Integer
    Private m_grups() As Grup = New Grup(0) {}
    Private m_numberOfGrups As Integer
    Private m_cgrps() As Cgrp = New Cgrp(0) {}
    Private m_numberOfCgrps As Integer
    Private m_joints() As Joint = New Joint(0) {}
    Private m_numberOfJoints As Integer
    Private m_persets() As Perset = New Perset(0) {}
    Private m_numberOfPersets As Integer
    Private m_elastcs() As Elastc = New Elastc(0) {}
    Private m_numberOfElastcs As Integer
    Private m_sects() As Sect = New Sect(0) {}
    Private m_numberOfSects As Integer
    Private m_members() As Member = New Member(0) {}
    Private m_numberOfMembers As Integer
    Private m_memberOffsets() As MemberOffsets = New MemberOffsets(0) {}
    Private m_numberOfMemberOffsets As Integer
    Private m_pgrups() As Pgrup = New Pgrup(0) {}
    Private m_numberOfPgrups As Integer
    Private m_plates() As Plate = New Plate(0) {}
    Private m_numberOfPlates As Integer
    Private m_loadcns() As Loadcn = New Loadcn(0) {}
    Private m_numberOfLoadcns As Integer
    Private m_loadUnifs() As LoadUnif = New LoadUnif(0) {}
    Private m_numberOfLoadUnifs As Integer
    Private m_loadConcs() As LoadConc = New LoadConc(0) {}
    Private m_numberOfLoadConcs As Integer
    Private m_loadMomts() As LoadMomt = New LoadMomt(0) {}
    Private m_numberOfLoadMomts As Integer
    Private m_loadJoins() As LoadJoin = New LoadJoin(0) {}
    Private m_numberOfLoadJoins As Integer
    ''' <summary>
    ''' Stored as free text. New sets it to "-Z", and the property accepts any string, including
    ''' Nothing.
    ''' </summary>
    Private m_selfWeight As String
    Private m_mtemps() As Mtemp = New Mtemp(0) {}
    Private m_numberOfMtemps As Integer
    Private m_ldcombs() As Ldcomb = New Ldcomb(0) {}
    Private m_numberOfLdcombs As Integer
    ''' <summary>
    ''' Indexed in step with m_wghtcnDead below: element k of both arrays describes the same entry,
    ''' and both share the single counter m_numberOfWghtcns.
    ''' </summary>
    Private m_wghtcns() As Integer = New Integer(0) {}
    Private m_wghtcnDead() As Boolean = New Boolean(0) {}
    Private m_numberOfWghtcns As Integer
    Private m_wghtUnifs() As WghtUnif = New WghtUnif(0) {}
    Private m_numberOfWghtUnifs As Integer
    Private m_wghtConcs() As WghtConc = New WghtConc(0) {}
    Private m_numberOfWghtConcs As Integer
    Private m_wghtJoins() As WghtJoin = New WghtJoin(0) {}
    Private m_numberOfWghtJoins As Integer
    Private m_sgrups() As Sgrup = New Sgrup(0) {}
    Private m_numberOfSgrups As Integer
    Private m_solids() As Solid = New Solid(0) {}
    Private m_numberOfSolids As Integer

    Public Property Title() As String
        Get
            Return m_title
        End Get
        Set(ByVal value As String)
            m_title = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores whatever object is passed, including Nothing; a later read of
    ''' Options.SteelCode would then raise NullReferenceException.
    ''' </summary>
    Public Property Options() As Options
        Get
            Return m_options
        End Get
        Set(ByVal value As Options)
            m_options = value
        End Set
    End Property

    Public Property Ldopt() As Ldopt
        Get
            Return m_ldopt
        End Get
        Set(ByVal value As Ldopt)
            m_ldopt = value
        End Set
    End Property

    Public Property Uniti() As Uniti
        Get
            Return m_uniti
        End Get
        Set(ByVal value As Uniti)
            m_uniti = value
        End Set
    End Property

    ''' <summary>
    ''' Declared Default, so model(i) on a Model reads or writes Dlcases(i). The getter indexes the
    ''' array directly, so any i above the current upper bound, or below 0, raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Dlcases(ByVal i As Integer) As String
        Get
            Return m_dlcases(i)
        End Get
        Set(ByVal value As String)
            ' Grow-on-write: with upper bound 0, writing Dlcases(3) runs ReDim Preserve
            ' m_dlcases(3), giving four elements. Index 0 keeps the "" set by New, and indexes 1
            ' and 2 are Nothing. A lower index never shrinks the array, and a negative i skips the
            ' ReDim and then fails on the assignment.
            If i > m_dlcases.GetUpperBound(0) Then ReDim Preserve m_dlcases(i)
            m_dlcases(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separately from the array length. Writing Dlcases(i) does not change it, and the getter
    ''' does not check it against the array, so the two can disagree.
    ''' </summary>
    Public Property NumberOfDlcases() As Integer
        Get
            Return m_numberOfDlcases
        End Get
        Set(ByVal value As Integer)
            m_numberOfDlcases = value
        End Set
    End Property

    Public Property Dynopt() As Dynopt
        Get
            Return m_dynopt
        End Get
        Set(ByVal value As Dynopt)
            m_dynopt = value
        End Set
    End Property

    Public Property Tmpopt() As Tmpopt
        Get
            Return m_tmpopt
        End Get
        Set(ByVal value As Tmpopt)
            m_tmpopt = value
        End Set
    End Property

    ''' <summary>
    ''' Same grow-on-write and bounded-read rules as Dlcases, but this is not the default property,
    ''' so it must be called by name.
    ''' </summary>
    Public Property Seclibs(ByVal i As Integer) As String
        Get
            Return m_seclibs(i)
        End Get
        Set(ByVal value As String)
            If i > m_seclibs.GetUpperBound(0) Then ReDim Preserve m_seclibs(i)
            m_seclibs(i) = value
        End Set
    End Property

    Public Property NumberOfSeclibs() As Integer
        Get
            Return m_numberOfSeclibs
        End Get
        Set(ByVal value As Integer)
            m_numberOfSeclibs = value
        End Set
    End Property

    ''' <summary>
    ''' For object arrays, a jump past the end leaves the intermediate slots as Nothing rather than
    ''' new Grup objects. For example, after writing Grups(2) on a fresh model, Grups(1) returns
    ''' Nothing while Grups(0) still returns the Grup made in New.
    ''' </summary>
    Public Property Grups(ByVal i As Integer) As Grup
        Get
            Return m_grups(i)
        End Get
        Set(ByVal value As Grup)
            If i > m_grups.GetUpperBound(0) Then ReDim Preserve m_grups(i)
            m_grups(i) = value
        End Set
    End Property

    Public Property NumberOfGrups() As Integer
        Get
            Return m_numberOfGrups
        End Get
        Set(ByVal value As Integer)
            m_numberOfGrups = value
        End Set
    End Property

    Public Property Cgrps(ByVal i As Integer) As Cgrp
        Get
            Return m_cgrps(i)
        End Get
        Set(ByVal value As Cgrp)
            If i > m_cgrps.GetUpperBound(0) Then ReDim Preserve m_cgrps(i)
            m_cgrps(i) = value
        End Set
    End Property

    Public Property NumberOfCgrps() As Integer
        Get
            Return m_numberOfCgrps
        End Get
        Set(ByVal value As Integer)
            m_numberOfCgrps = value
        End Set
    End Property

    Public Property Joints(ByVal i As Integer) As Joint
        Get
            Return m_joints(i)
        End Get
        Set(ByVal value As Joint)
            ' ReDim Preserve allocates a new array and copies the existing elements. Filling
            ' joints one index at a time therefore copies the array once per new index, while
            ' writing the highest index first grows it in a single step.
            If i > m_joints.GetUpperBound(0) Then ReDim Preserve m_joints(i)
            m_joints(i) = value
        End Set
    End Property

    Public Property NumberOfJoints() As Integer
        Get
            Return m_numberOfJoints
        End Get
        Set(ByVal value As Integer)
            m_numberOfJoints = value
        End Set
    End Property

    Public Property Persets(ByVal i As Integer) As Perset
        Get
            Return m_persets(i)
        End Get
        Set(ByVal value As Perset)
            If i > m_persets.GetUpperBound(0) Then ReDim Preserve m_persets(i)
            m_persets(i) = value
        End Set
    End Property

    Public Property NumberOfPersets() As Integer
        Get
            Return m_numberOfPersets
        End Get
        Set(ByVal value As Integer)
            m_numberOfPersets = value
        End Set
    End Property

    Public Property Elastcs(ByVal i As Integer) As Elastc
        Get
            Return m_elastcs(i)
        End Get
        Set(ByVal value As Elastc)
            If i > m_elastcs.GetUpperBound(0) Then ReDim Preserve m_elastcs(i)
            m_elastcs(i) = value
        End Set
    End Property

    Public Property NumberOfElastcs() As Integer
        Get
            Return m_numberOfElastcs
        End Get
        Set(ByVal value As Integer)
            m_numberOfElastcs = value
        End Set
    End Property

    Public Property Sects(ByVal i As Integer) As Sect
        Get
            Return m_sects(i)
        End Get
        Set(ByVal value As Sect)
            If i > m_sects.GetUpperBound(0) Then ReDim Preserve m_sects(i)
            m_sects(i) = value
        End Set
    End Property

    Public Property NumberOfSects() As Integer
        Get
            Return m_numberOfSects
        End Get
        Set(ByVal value As Integer)
            m_numberOfSects = value
        End Set
    End Property

    Public Property Members(ByVal i As Integer) As Member
        Get
            Return m_members(i)
        End Get
        Set(ByVal value As Member)
            If i > m_members.GetUpperBound(0) Then ReDim Preserve m_members(i)
            m_members(i) = value
        End Set
    End Property

    Public Property NumberOfMembers() As Integer
        Get
            Return m_numberOfMembers
        End Get
        Set(ByVal value As Integer)
            m_numberOfMembers = value
        End Set
    End Property

    Public Property MemberOffsets(ByVal i As Integer) As MemberOffsets
        Get
            Return m_memberOffsets(i)
        End Get
        Set(ByVal value As MemberOffsets)
            If i > m_memberOffsets.GetUpperBound(0) Then ReDim Preserve m_memberOffsets(i)
            m_memberOffsets(i) = value
        End Set
    End Property

    Public Property NumberOfMemberOffsets() As Integer
        Get
            Return m_numberOfMemberOffsets
        End Get
        Set(ByVal value As Integer)
            m_numberOfMemberOffsets = value
        End Set
    End Property

    Public Property Pgrups(ByVal i As Integer) As Pgrup
        Get
            Return m_pgrups(i)
        End Get
        Set(ByVal value As Pgrup)
            If i > m_pgrups.GetUpperBound(0) Then ReDim Preserve m_pgrups(i)
            m_pgrups(i) = value
        End Set
    End Property

    Public Property NumberOfPgrups() As Integer
        Get
            Return m_numberOfPgrups
        End Get
        Set(ByVal value As Integer)
            m_numberOfPgrups = value
        End Set
    End Property

    ''' <summary>
    ''' Model stores Plates and Pgrups in separate arrays and does not link them; a Plate names its
    ''' group only through its PlateGroupId string.
    ''' </summary>
    Public Property Plates(ByVal i As Integer) As Plate
        Get
            Return m_plates(i)
        End Get
        Set(ByVal value As Plate)
            If i > m_plates.GetUpperBound(0) Then ReDim Preserve m_plates(i)
            m_plates(i) = value
        End Set
    End Property

    Public Property NumberOfPlates() As Integer
        Get
            Return m_numberOfPlates
        End Get
        Set(ByVal value As Integer)
            m_numberOfPlates = value
        End Set
    End Property

    ''' <summary>
    ''' As with every collection here, element storage and NumberOfLoadcns are independent. A loop
    ''' bounded by the counter stays inside the array only if every index it visits has been written
    ''' or is index 0.
    ''' </summary>
    Public Property Loadcns(ByVal i As Integer) As Loadcn
        Get
            Return m_loadcns(i)
        End Get
        Set(ByVal value As Loadcn)
            If i > m_loadcns.GetUpperBound(0) Then ReDim Preserve m_loadcns(i)
            m_loadcns(i) = value
        End Set
    End Property

    Public Property NumberOfLoadcns() As Integer
        Get
            Return m_numberOfLoadcns
        End Get
        Set(ByVal value As Integer)
            m_numberOfLoadcns = value
        End Set
    End Property

    Public Property LoadUnifs(ByVal i As Integer) As LoadUnif
        Get
            Return m_loadUnifs(i)
        End Get
        Set(ByVal value As LoadUnif)
            If i > m_loadUnifs.GetUpperBound(0) Then ReDim Preserve m_loadUnifs(i)
            m_loadUnifs(i) = value
        End Set
    End Property

    Public Property NumberOfLoadUnifs() As Integer
        Get
            Return m_numberOfLoadUnifs
        End Get
        Set(ByVal value As Integer)
            m_numberOfLoadUnifs = value
        End Set
    End Property

    Public Property LoadConcs(ByVal i As Integer) As LoadConc
        Get
            Return m_loadConcs(i)
        End Get
        Set(ByVal value As LoadConc)
            If i > m_loadConcs.GetUpperBound(0) Then ReDim Preserve m_loadConcs(i)
            m_loadConcs(i) = value
        End Set
    End Property

    Public Property NumberOfLoadConcs() As Integer
        Get
            Return m_numberOfLoadConcs
        End Get
        Set(ByVal value As Integer)
            m_numberOfLoadConcs = value
        End Set
    End Property

    Public Property LoadMomts(ByVal i As Integer) As LoadMomt
        Get
            Return m_loadMomts(i)
        End Get
        Set(ByVal value As LoadMomt)
            If i > m_loadMomts.GetUpperBound(0) Then ReDim Preserve m_loadMomts(i)
            m_loadMomts(i) = value
        End Set
    End Property

    Public Property NumberOfLoadMomts() As Integer
        Get
            Return m_numberOfLoadMomts
        End Get
        Set(ByVal value As Integer)
            m_numberOfLoadMomts = value
        End Set
    End Property

    Public Property LoadJoins(ByVal i As Integer) As LoadJoin
        Get
            Return m_loadJoins(i)
        End Get
        Set(ByVal value As LoadJoin)
            If i > m_loadJoins.GetUpperBound(0) Then ReDim Preserve m_loadJoins(i)
            m_loadJoins(i) = value
        End Set
    End Property

    Public Property NumberOfLoadJoins() As Integer
        Get
            Return m_numberOfLoadJoins
        End Get
        Set(ByVal value As Integer)
            m_numberOfLoadJoins = value
        End Set
    End Property

    Public Property SelfWeight() As String
        Get
            Return m_selfWeight
        End Get
        Set(ByVal value As String)
            m_selfWeight = value
        End Set
    End Property

    Public Property Mtemps(ByVal i As Integer) As Mtemp
        Get
            Return m_mtemps(i)
        End Get
        Set(ByVal value As Mtemp)
            If i > m_mtemps.GetUpperBound(0) Then ReDim Preserve m_mtemps(i)
            m_mtemps(i) = value
        End Set
    End Property

    Public Property NumberOfMtemps() As Integer
        Get
            Return m_numberOfMtemps
        End Get
        Set(ByVal value As Integer)
            m_numberOfMtemps = value
        End Set
    End Property

    Public Property Ldcombs(ByVal i As Integer) As Ldcomb
        Get
            Return m_ldcombs(i)
        End Get
        Set(ByVal value As Ldcomb)
            If i > m_ldcombs.GetUpperBound(0) Then ReDim Preserve m_ldcombs(i)
            m_ldcombs(i) = value
        End Set
    End Property

    Public Property NumberOfLdcombs() As Integer
        Get
            Return m_numberOfLdcombs
        End Get
        Set(ByVal value As Integer)
            m_numberOfLdcombs = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads m_wghtcns only and does not consult the dead flag at the same index.
    ''' </summary>
    Public Property Wghtcns(ByVal i As Integer) As Integer
        Get
            Return m_wghtcns(i)
        End Get
        Set(ByVal value As Integer)
            ' Both arrays are resized only when m_wghtcns is too short. If m_wghtcnDead is already
            ' longer, it is left as it is, so the flags above i are kept.
            If i > m_wghtcns.GetUpperBound(0) Then
                ReDim Preserve m_wghtcns(i)
                If i > m_wghtcnDead.GetUpperBound(0) Then ReDim Preserve m_wghtcnDead(i)
            End If
            m_wghtcns(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Writing the flag grows only m_wghtcnDead. After a fresh model sets WghtcnDead(5) = True,
    ''' m_wghtcns still has upper bound 0, so reading Wghtcns(5) throws until Wghtcns(5) is written.
    ''' That write then grows m_wghtcns and, because m_wghtcnDead already reaches 5, leaves the flag
    ''' in place.
    ''' </summary>
    Public Property WghtcnDead(ByVal i As Integer) As Boolean
        Get
            Return m_wghtcnDead(i)
        End Get
        Set(ByVal value As Boolean)
            If i > m_wghtcnDead.GetUpperBound(0) Then ReDim Preserve m_wghtcnDead(i)
            m_wghtcnDead(i) = value
        End Set
    End Property

    ''' <summary>
    ''' This one counter covers both Wghtcns and WghtcnDead.
    ''' </summary>
    Public Property NumberOfWghtcns() As Integer
        Get
            Return m_numberOfWghtcns
        End Get
        Set(ByVal value As Integer)
            m_numberOfWghtcns = value
        End Set
    End Property

    Public Property WghtUnifs(ByVal i As Integer) As WghtUnif
        Get
            Return m_wghtUnifs(i)
        End Get
        Set(ByVal value As WghtUnif)
            If i > m_wghtUnifs.GetUpperBound(0) Then ReDim Preserve m_wghtUnifs(i)
            m_wghtUnifs(i) = value
        End Set
    End Property

    Public Property NumberOfWghtUnifs() As Integer
        Get
            Return m_numberOfWghtUnifs
        End Get
        Set(ByVal value As Integer)
            m_numberOfWghtUnifs = value
        End Set
    End Property

    Public Property WghtConcs(ByVal i As Integer) As WghtConc
        Get
            Return m_wghtConcs(i)
        End Get
        Set(ByVal value As WghtConc)
            If i > m_wghtConcs.GetUpperBound(0) Then ReDim Preserve m_wghtConcs(i)
            m_wghtConcs(i) = value
        End Set
    End Property

    Public Property NumberOfWghtConcs() As Integer
        Get
            Return m_numberOfWghtConcs
        End Get
        Set(ByVal value As Integer)
            m_numberOfWghtConcs = value
        End Set
    End Property

    Public Property WghtJoins(ByVal i As Integer) As WghtJoin
        Get
            Return m_wghtJoins(i)
        End Get
        Set(ByVal value As WghtJoin)
            If i > m_wghtJoins.GetUpperBound(0) Then ReDim Preserve m_wghtJoins(i)
            m_wghtJoins(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object rather than Integer, unlike every other counter. The getter returns the Integer
    ''' boxed as Object, and the setter converts with CInt. So 7 and "7" both store 7, 2.5 stores 2
    ''' and 3.5 stores 4 (round half to even), Nothing stores 0, a non-numeric string throws
    ''' InvalidCastException, and a value outside Integer range throws OverflowException.
    ''' </summary>
    Public Property NumberOfWghtJoins() As Object
        Get
            Return m_numberOfWghtJoins
        End Get
        Set(ByVal value As Object)
            m_numberOfWghtJoins = CInt(value)
        End Set
    End Property

    Public Property Sgrups(ByVal i As Integer) As Sgrup
        Get
            Return m_sgrups(i)
        End Get
        Set(ByVal value As Sgrup)
            If i > m_sgrups.GetUpperBound(0) Then ReDim Preserve m_sgrups(i)
            m_sgrups(i) = value
        End Set
    End Property

    Public Property NumberOfSgrups() As Integer
        Get
            Return m_numberOfSgrups
        End Get
        Set(ByVal value As Integer)
            m_numberOfSgrups = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same grow-on-write pattern; slot 0 starts as the Solid created in New, and a
    ''' jump past the end leaves Nothing in the gap.
    ''' </summary>
    Public Property Solids(ByVal i As Integer) As Solid
        Get
            Return m_solids(i)
        End Get
        Set(ByVal value As Solid)
            If i > m_solids.GetUpperBound(0) Then ReDim Preserve m_solids(i)
            m_solids(i) = value
        End Set
    End Property

    Public Property NumberOfSolids() As Integer
        Get
            Return m_numberOfSolids
        End Get
        Set(ByVal value As Integer)
            m_numberOfSolids = value
        End Set
    End Property

    ''' <summary>
    ''' Gives every settings field a new object and every collection's element 0 a default value or
    ''' object, and sets the counters to 0. Each assignment is independent, so their order does not
    ''' matter. What matters is that, straight after construction, the settings getters and every
    ''' index-0 read return a value instead of Nothing.
    ''' </summary>
    Public Sub New()
        m_title = ""
        m_options = New Options()
        m_ldopt = New Ldopt()
        m_uniti = New Uniti()
        ' Element 0 of each string list starts as "" rather than Nothing.
        m_dlcases(0) = ""
        m_dynopt = New Dynopt()
        m_tmpopt = New Tmpopt()
        m_seclibs(0) = ""
        m_numberOfSeclibs = 0
        m_grups(0) = New Grup()
        m_numberOfGrups = 0
        m_cgrps(0) = New Cgrp()
        m_numberOfCgrps = 0
        m_joints(0) = New Joint()
        m_numberOfJoints = 0
        m_persets(0) = New Perset()
        m_numberOfPersets = 0
        m_elastcs(0) = New Elastc()
        m_numberOfElastcs = 0
        m_sects(0) = New Sect()
        m_numberOfSects = 0
        m_members(0) = New Member()
        m_numberOfMembers = 0
        m_memberOffsets(0) = New MemberOffsets()
        m_numberOfMemberOffsets = 0
        m_pgrups(0) = New Pgrup()
        m_numberOfPgrups = 0
        m_plates(0) = New Plate()
        m_numberOfPlates = 0
        ' Element 0 of the weight-case integers starts at 1 rather than the Integer default of 0,
        ' while the matching m_wghtcnDead(0) is left False.
        m_wghtcns(0) = 1
        m_numberOfWghtcns = 0
        m_wghtUnifs(0) = New WghtUnif()
        m_numberOfWghtUnifs = 0
        m_wghtConcs(0) = New WghtConc()
        m_numberOfWghtConcs = 0
        m_wghtJoins(0) = New WghtJoin()
        m_numberOfWghtJoins = 0
        m_loadcns(0) = New Loadcn()
        m_numberOfLoadcns = 0
        m_loadUnifs(0) = New LoadUnif()
        m_numberOfLoadUnifs = 0
        m_loadConcs(0) = New LoadConc()
        m_numberOfLoadConcs = 0
        m_loadMomts(0) = New LoadMomt()
        m_numberOfLoadMomts = 0
        m_loadJoins(0) = New LoadJoin()
        m_numberOfLoadJoins = 0
        ' Default self-weight string, stored as given with no parsing here.
        m_selfWeight = "-Z"
        m_mtemps(0) = New Mtemp()
        m_numberOfMtemps = 0
        m_ldcombs(0) = New Ldcomb()
        m_numberOfLdcombs = 0
        m_sgrups(0) = New Sgrup()
        m_numberOfSgrups = 0
        m_solids(0) = New Solid()
        m_numberOfSolids = 0
    End Sub


End Class

''' <summary>
''' Plain record of seven fields with no validation. Until set, Axis is Chr(0), the three Doubles
''' are 0 and the three Strings are Nothing, so the default Mtemp in a Model's slot 0 carries
''' exactly those values.
''' </summary>
Public Class Mtemp
    Private m_axis As Char
    Private m_thermalCoefficient As Double
    Private m_firstTemperature As Double
    Private m_secondTemperature As Double
    ''' <summary>
    ''' Joints are referenced by string ids rather than by Joint objects or array indexes, so
    ''' nothing here checks that the ids exist in the Model's joint list.
    ''' </summary>
    Private m_startJointId As String
    Private m_endJointId As String
    Private m_comment As String

    Public Property Axis() As Char
        Get
            Return m_axis
        End Get
        Set(ByVal value As Char)
            m_axis = value
        End Set
    End Property

    Public Property ThermalCoefficient() As Double
        Get
            Return m_thermalCoefficient
        End Get
        Set(ByVal value As Double)
            m_thermalCoefficient = value
        End Set
    End Property

    Public Property FirstTemperature() As Double
        Get
            Return m_firstTemperature
        End Get
        Set(ByVal value As Double)
            m_firstTemperature = value
        End Set
    End Property

    Public Property SecondTemperature() As Double
        Get
            Return m_secondTemperature
        End Get
        Set(ByVal value As Double)
            m_secondTemperature = value
        End Set
    End Property

    Public Property StartJointId() As String
        Get
            Return m_startJointId
        End Get
        Set(ByVal value As String)
            m_startJointId = value
        End Set
    End Property

    Public Property EndJointId() As String
        Get
            Return m_endJointId
        End Get
        Set(ByVal value As String)
            m_endJointId = value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return m_comment
        End Get
        Set(ByVal value As String)
            m_comment = value
        End Set
    End Property

End Class

''' <summary>
''' The only setting held here. The field initializer runs for every new Options, including the one
''' Model.New creates, so SteelCode starts as "SA9" unless replaced.
''' </summary>
Public Class Options
    Private m_steelCode As String = "SA9"
    Public Property SteelCode() As String
        Get
            Return m_steelCode
        End Get
        Set(ByVal value As String)
            m_steelCode = value
        End Set
    End Property

End Class

''' <summary>
''' Record of one joint id, one load case id and a fixed set of six Double values.
''' </summary>
Public Class Perset
    Private m_jointId As String
    ''' <summary>
    ''' m_settlement(5) declares six elements, indexes 0 to 5, all starting at 0.
    ''' </summary>
    Private m_settlement(5) As Double
    Private m_loadCaseId As String

    Public Property JointId() As String
        Get
            Return m_jointId
        End Get
        Set(ByVal value As String)
            m_jointId = value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so perset(i) reads or writes Settlement(i). Unlike the Model collections,
    ''' this array never grows: any index outside 0 to 5 raises IndexOutOfRangeException on both
    ''' read and write.
    ''' </summary>
    Default Public Property Settlement(ByVal i As Integer) As Double
        Get
            Return m_settlement(i)
        End Get
        Set(ByVal value As Double)
            m_settlement(i) = value
        End Set
    End Property

    Public Property LoadCaseId() As String
        Get
            Return m_loadCaseId
        End Get
        Set(ByVal value As String)
            m_loadCaseId = value
        End Set
    End Property

End Class

''' <summary>
''' Plain record of plate-group settings with no derived values or checks. Numeric fields start at
''' 0, Char fields at Chr(0) and strings at Nothing.
''' </summary>
Public Class Pgrup
    Private m_plateGroupId As String
    ''' <summary>
    ''' OffsetOption is a Char here but an Integer on Plate, so copying a group's option onto a
    ''' plate is not a plain assignment between like types.
    ''' </summary>
    Private m_offsetOption As Char
    Private m_plateThickness As Double
    Private m_elasticModulus As Double
    Private m_poissonsRatio As Double
    Private m_minYieldStress As Double
    Private m_offsetZ As Double
    Private m_weightDensity As Double
    Private m_shearPanelOption As Char
    Private m_analysisMaterial As String

    Public Property PlateGroupId() As String
        Get
            Return m_plateGroupId
        End Get
        Set(ByVal value As String)
            m_plateGroupId = value
        End Set
    End Property

    Public Property OffsetOption() As Char
        Get
            Return m_offsetOption
        End Get
        Set(ByVal value As Char)
            m_offsetOption = value
        End Set
    End Property

    Public Property PlateThickness() As Double
        Get
            Return m_plateThickness
        End Get
        Set(ByVal value As Double)
            m_plateThickness = value
        End Set
    End Property

    Public Property ElasticModulus() As Double
        Get
            Return m_elasticModulus
        End Get
        Set(ByVal value As Double)
            m_elasticModulus = value
        End Set
    End Property

    Public Property PoissonsRatio() As Double
        Get
            Return m_poissonsRatio
        End Get
        Set(ByVal value As Double)
            m_poissonsRatio = value
        End Set
    End Property

    Public Property MinYieldStress() As Double
        Get
            Return m_minYieldStress
        End Get
        Set(ByVal value As Double)
            m_minYieldStress = value
        End Set
    End Property

    Public Property OffsetZ() As Double
        Get
            Return m_offsetZ
        End Get
        Set(ByVal value As Double)
            m_offsetZ = value
        End Set
    End Property

    Public Property WeightDensity() As Double
        Get
            Return m_weightDensity
        End Get
        Set(ByVal value As Double)
            m_weightDensity = value
        End Set
    End Property

    Public Property ShearPanelOption() As Char
        Get
            Return m_shearPanelOption
        End Get
        Set(ByVal value As Char)
            m_shearPanelOption = value
        End Set
    End Property

    Public Property AnalysisMaterial() As String
        Get
            Return m_analysisMaterial
        End Get
        Set(ByVal value As String)
            m_analysisMaterial = value
        End Set
    End Property

End Class

''' <summary>
''' Plate record that holds its own copies of thickness and material values alongside PlateGroupId.
''' Nothing in the class reads those values from a Pgrup or falls back to one when they are 0.
''' </summary>
Public Class Plate
    Private m_name As String
    ''' <summary>
    ''' m_joints(3) declares four elements, indexes 0 to 3, each Nothing until written.
    ''' </summary>
    Private m_joints(3) As String
    Private m_plateGroupId As String
    Private m_reportSkip As String
    Private m_plateThickness As Double
    Private m_offsetOption As Integer
    Private m_elasticModulus As Double
    Private m_poissonsRatio As Double
    Private m_minYieldStress As Double
    Private m_steelDensity As Double
    Private m_analysisId As String

    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so plate(i) addresses the joint id at i. The array is fixed: index 4 or a
    ''' negative index raises IndexOutOfRangeException, and a plate given only three ids keeps
    ''' Nothing in the unused slot.
    ''' </summary>
    Default Public Property Joints(ByVal i As Integer) As String
        Get
            Return m_joints(i)
        End Get
        Set(ByVal value As String)
            m_joints(i) = value
        End Set
    End Property

    Public Property PlateGroupId() As String
        Get
            Return m_plateGroupId
        End Get
        Set(ByVal value As String)
            m_plateGroupId = value
        End Set
    End Property

    Public Property ReportSkip() As String
        Get
            Return m_reportSkip
        End Get
        Set(ByVal value As String)
            m_reportSkip = value
        End Set
    End Property

    Public Property PlateThickness() As Double
        Get
            Return m_plateThickness
        End Get
        Set(ByVal value As Double)
            m_plateThickness = value
        End Set
    End Property

    Public Property OffsetOption() As Integer
        Get
            Return m_offsetOption
        End Get
        Set(ByVal value As Integer)
            m_offsetOption = value
        End Set
    End Property

    Public Property ElasticModulus() As Double
        Get
            Return m_elasticModulus
        End Get
        Set(ByVal value As Double)
            m_elasticModulus = value
        End Set
    End Property

    Public Property PoissonsRatio() As Double
        Get
            Return m_poissonsRatio
        End Get
        Set(ByVal value As Double)
            m_poissonsRatio = value
        End Set
    End Property

    Public Property MinYieldStress() As Double
        Get
            Return m_minYieldStress
        End Get
        Set(ByVal value As Double)
            m_minYieldStress = value
        End Set
    End Property

    Public Property SteelDensity() As Double
        Get
            Return m_steelDensity
        End Get
        Set(ByVal value As Double)
            m_steelDensity = value
        End Set
    End Property

    Public Property AnalysisId() As String
        Get
            Return m_analysisId
        End Get
        Set(ByVal value As String)
            m_analysisId = value
        End Set
    End Property

End Class

''' <summary>
''' Section record holding an id, a SectionType value, four stored section properties and six
''' dimensions. Area, torsional constant and inertias are stored as given; nothing here computes
''' them from Dimensions.
''' </summary>
Public Class Sect
    Private m_sectionId As String
    Private m_sectionType As SectionType
    Private m_area As Double
    Private m_torsionalConstant As Double
    Private m_inertiaY As Double
    Private m_inertiaZ As Double
    ''' <summary>
    ''' Six elements, indexes 0 to 5, all starting at 0.
    ''' </summary>
    Private m_dimensions(5) As Double

    Public Property SectionId() As String
        Get
            Return m_sectionId
        End Get
        Set(ByVal value As String)
            m_sectionId = value
        End Set
    End Property

    Public Property SectionType() As SectionType
        Get
            Return m_sectionType
        End Get
        Set(ByVal value As SectionType)
            m_sectionType = value
        End Set
    End Property

    Public Property Area() As Double
        Get
            Return m_area
        End Get
        Set(ByVal value As Double)
            m_area = value
        End Set
    End Property

    Public Property TorsionalConstant() As Double
        Get
            Return m_torsionalConstant
        End Get
        Set(ByVal value As Double)
            m_torsionalConstant = value
        End Set
    End Property

    Public Property InertiaY() As Double
        Get
            Return m_inertiaY
        End Get
        Set(ByVal value As Double)
            m_inertiaY = value
        End Set
    End Property

    Public Property InertiaZ() As Double
        Get
            Return m_inertiaZ
        End Get
        Set(ByVal value As Double)
            m_inertiaZ = value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so sect(i) reads or writes Dimensions(i). The array is fixed at six
    ''' elements, and any other index throws IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Dimensions(ByVal i As Integer) As Double
        Get
            Return m_dimensions(i)
        End Get
        Set(ByVal value As Double)
            m_dimensions(i) = value
        End Set
    End Property

End Class

End Namespace
