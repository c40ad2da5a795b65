''' <summary>
''' Holds public string constants naming analysis case types, result combination methods and result
''' quantities; as members of a public module, they can be used anywhere in the project without the
''' module's name.
''' </summary>
Public Module modGlobal

    'Global constants
    Public Const LINEAR_STATIC As String = "Linear Static"
    Public Const NONLINEAR_STATIC As String = "Nonlinear Static"
    Public Const STAGED_CONSTRUCTION As String = "Staged Construction"

    ''' <summary>
    ''' Text for result combination and result quantity choices.
    ''' </summary>
    Public Const ABS_VAL_SUM As String = "Absolute Value Sum"
    Public Const SUM_SQUARES As String = "Sum of Squares"
    ''' <summary>
    ''' The period after "Max" is part of the value, so any text compared with this constant must
    ''' include it.
    ''' </summary>
    Public Const MAX_ABS_VAL As String = "Max. Absolute Value"
    Public Const ALGEBRAIC_SUM As String = "Algebraic Sum"

    ''' <summary>
    ''' The constants from here on are result quantity choices.
    ''' </summary>
    Public Const JOINT_DISPLACEMENT As String = "Joint Displacement"
    Public Const JOINT_REACTION As String = "Joint Reaction"
    Public Const FRAME_FORCE As String = "Frame Force"
    Public Const CABLE_TENSION As String = "Cable Tension"
    Public Const TENDON_TENSION As String = "Tendon Tension"
    Public Const LINK_FORCE As String = "Link Force"
    Public Const LINK_DEFORMATION As String = "Link Deformation"
    Public Const GEN_DISPLACEMENT As String = "Generalized Displacement"
    Public Const BRIDGE_FORCE As String = "Bridge Force"

End Module
