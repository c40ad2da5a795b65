''' <summary>
''' Wraps a SAP2000 model object, either starting a new blank model file or opening an existing one.
''' Nothing in the class assigns mSapModel, so the caller must set it before calling any method. Two
''' flags track the mode: InitializeNewModel sets mNewInitialized and clears mReadOpened, while
''' OpenModel does the reverse. CreateModel initializes the model on demand, sets the merge
''' tolerance under kip-ft-F units, switches to the caller's units, then makes and saves a blank
''' file. OpenModel reports whether the file's database units are metric and leaves the present
''' units at kip-ft-F.
''' </summary>
Public Class ExrSAPExchange
    Public msapObject As SAP2000v16.SapObject
    Public mSapModel As SAP2000v16.cSapModel
    Public mNewInitialized As Boolean
    Public mReadOpened As Boolean
    Public Sub New()
        Dim dummy As Boolean = True
    End Sub
    Protected Overrides Sub Finalize()
        mSapModel = Nothing
        msapObject = Nothing
        MyBase.Finalize()
    End Sub

    Public Sub InitializeNewModel(ByVal sap_units As SAP2000v16.eUnits)
        Dim ret As Integer
        ' Repeat calls do nothing until OpenModel clears the flag.
        If (mNewInitialized = True) Then
            Exit Sub
        End If
        'initialize model
        ret = mSapModel.InitializeNewModel(sap_units)
        ' The API signals failure with any nonzero return.
        If (Not ret = 0) Then
            Throw New System.Exception("Unable to initialize SAP2000 model")
        End If

        mNewInitialized = True
        mReadOpened = False
    End Sub

    Public Function CreateModel(ByVal filename As String, ByVal sap_units As SAP2000v16.eUnits) As Boolean
        Dim ret As Integer

        If (Not mNewInitialized) Then
            InitializeNewModel(sap_units)
        End If

        ' as the model builder makes the sap model (feet most likely) the sap2000 model would revert to that
        ' unit system when calling newblank.  Because of this, set units before creating the blank file
        ' and use the sap_units
        mSapModel.SetPresentUnits(SAP2000v16.eUnits.kip_ft_F)
        ' The tolerance value is read in kip-ft-F, since those units are present at this point.
        mSapModel.SetMergeTol(PointCoordCompare.mergeTolerance)

        mSapModel.SetPresentUnits(sap_units)

        'create and save model
        ret = mSapModel.File.NewBlank()
        If (ret = 0) Then
            ret = mSapModel.File.Save(filename)
        End If


        ' A failing NewBlank skips Save, and a failure in either step gives False.
        If (Not ret = 0) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function OpenModel(ByVal sap_filename As String, ByRef isMetric As Boolean) As Boolean
        Dim sap_units As SAP2000v16.eUnits
        Dim ret As Integer = mSapModel.File.OpenFile(sap_filename)
        If (Not ret = 0) Then
            Return False
        End If

        ' This is always True here, because a failed open has already returned.
        mReadOpened = (ret = 0)
        mNewInitialized = False

        sap_units = mSapModel.GetDatabaseUnits()
        Select Case sap_units
            ' Only these unit codes count as metric. Any other database unit gives False.
            Case SAP2000v16.eUnits.kN_mm_C, SAP2000v16.eUnits.kN_m_C, SAP2000v16.eUnits. _
                    kgf_mm_C, SAP2000v16.eUnits.kgf_m_C, SAP2000v16.eUnits.N_mm_C, SAP2000v16.eUnits. _
                    N_m_C, SAP2000v16.eUnits.Ton_mm_C, SAP2000v16.eUnits.Ton_m_C, SAP2000v16.eUnits. _
                    kN_cm_C, SAP2000v16.eUnits.kgf_cm_C, SAP2000v16.eUnits.N_cm_C, SAP2000v16.eUnits. _
                    Ton_cm_C
                isMetric = True
            Case Else
                isMetric = False
        End Select
        ' The present units are reset even for metric files, so later API calls work in kip-ft-F.
        mSapModel.SetPresentUnits(SAP2000v16.eUnits.kip_ft_F)
        Return True
    End Function

End Class
