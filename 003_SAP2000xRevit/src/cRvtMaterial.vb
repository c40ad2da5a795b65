' Converts frame-section materials between a SAP2000 model and an exchange file. Shared methods
' find a section's material name, turn each distinct SAP material into a cRvtMaterial with
' rescaled moduli and strengths, and number it once; instances later write those values back into
' a SAP model. GetMaterialName dispatches on section type through a table filled by the shared
' constructor, ProvideNo caches each material by trimmed, case-insensitive name and bumps the
' file's counter, and PutMaterialsInArray copies the collected list into the file's one-based
' arrays. The caches are Shared, so they persist across calls and instances.
Option Explicit On

Imports System.Collections.Generic
Imports SAP2000v16

''' <summary>
''' Value type: a copy taken from exportedMaterialsList or RevitMaterials is independent, so
''' ImportInSAP's in-place rescaling only changes the copy it runs on.
''' </summary>
Friend Structure cRvtMaterial
#Region "Class Variables"

    ''' <summary>
    ''' Signature shared by every per-section lookup so they can sit in one table; each receives the
    ''' model, the section property name and the frame object name.
    ''' </summary>
    Private Delegate Function RetrieveMatFunction(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
    ''' <summary>
    ''' Keyed by SAP section type and filled once by the shared constructor; GetMaterialName
    ''' consults it before falling back to the General and SD reads.
    ''' </summary>
    Private Shared the_retrieve_mat_functions As SortedDictionary(Of eFramePropType, RetrieveMatFunction)
    Public Shared materialNames As New List(Of String)
    ''' <summary>
    ''' Read by GetMaterialType to map an ID to a material name, whose design type is then taken
    ''' from processedMaterialTypes.
    ''' </summary>
    Public Shared materialIDsAndNames As New SortedDictionary(Of Integer, String)
    ''' <summary>
    ''' Guards the shear-modulus ratio in ImportInSAP against division by a zero or near-zero value.
    ''' </summary>
    Public Shared ReadOnly verySmallTol As Double = 1.0E-300
#End Region
    'assigns each Revit Unit So that Revit.Unit * RevitToSAPUnit = SAP2000.Unit     
    Private Const CSIxRevitToMetricUnitWeight As Double = 0.010764
    ''' <summary>
    ''' The unit weight exported by InitFromSAPIsotropicProperties is multiplied by the unshown
    ''' factor on the constant line above and divided by OneRevitForceUnitInKip, a net factor of
    ''' about 157.09; ImportInSAP's 0.006365826537466267 is roughly its reciprocal.
    ''' </summary>
    Public Const CSIxToMetricStress As Double = 0.334554
    Public Const OneRevitForceUnitInKip As Double = 6.852175684928689E-05

    Public Const OneRevitMassUnitInKip As Double = 0.002204622621848776

    ''' <summary>
    ''' Trimmed material name to the one-based index given by ProvideNo; the case-insensitive
    ''' comparer makes "Steel" and "STEEL" share one entry.
    ''' </summary>
    Public Shared exportedMaterialIndices As New SortedDictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Same keys as exportedMaterialIndices, holding the SAP design type found when the material
    ''' was first processed, so repeat lookups can return it without querying SAP.
    ''' </summary>
    Public Shared processedMaterialTypes As New SortedDictionary(Of String, eMatType)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Insertion order matters: the n-th entry is the material ProvideNo numbered n when the file's
    ''' counter began at zero, and PutMaterialsInArray relies on that order.
    ''' </summary>
    Public Shared exportedMaterialsList As New List(Of cRvtMaterial)

    ''' <summary>
    ''' Together with joistMatName forms a one-time cache: once set, every joist section gets the
    ''' same name without asking SAP again; clearing it forces a new lookup.
    ''' </summary>
    Public Shared lookedForJoistMat As Boolean
    Private Shared joistMatName As String

#Region "Member Variables"
    Public GUIDS As StrGUIDS
    Public ID As Integer
    Public MaterialName As String
    Public MaterialType As Integer 'no design 0, concrete = 1, steel = 2
    ''' <summary>
    ''' Each array keeps its primary value at index 1; the import code ignores index 0, and entries
    ''' from index 2 are only compared against index 1 by IsRevitIsotropicMaterial.
    ''' </summary>
    Public YoungsModulus() As Double
    Public PoissonModulus() As Double
    Public ShearModulus() As Double
    Public ThermalExpCoeff() As Double
    Public UnitWeight As Double
    Public DampingRatio As Double
    Public BendingReinforcement As Double
    Public ShearReinforcement As Double
    Public ResistanceCalcStrength As Double
    Public Behaviour As Integer

    'Concrete
    Public ConcreteCompression As Double
    Public ConcreteLightWeight As Double
    Public ConcreteShearStrengthReduction As Double

    'Steel
    Public SteelMinimumYieldStress As Double
    Public SteelMinimumTensileStrength As Double
    Public SteelReductionFactor As Double
#End Region


    ''' <summary>
    ''' Runs once before the first shared member is used, so GetMaterialName always finds a filled
    ''' table. Cold-formed double channels and double angles reuse the hot-rolled double lookups.
    ''' </summary>
    Shared Sub New()
        the_retrieve_mat_functions = New SortedDictionary(Of eFramePropType, RetrieveMatFunction)()

        'user defined sections
        the_retrieve_mat_functions(eFramePropType.SECTION_I) = AddressOf cSxRSection.RetrieveISectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_CHANNEL) = AddressOf cSxRSection.RetrieveChannelSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_T) = AddressOf cSxRSection.RetrieveTeeSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_ANGLE) = AddressOf cSxRSection.RetrieveAngleSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_BOX) = AddressOf cSxRSection.RetrieveTubeSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_PIPE) = AddressOf cSxRSection.RetrievePipeSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_RECTANGULAR) = AddressOf cSxRSection.RetrieveRectangleSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_CIRCLE) = AddressOf cSxRSection.RetrieveCircleSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_COLD_C) = AddressOf cSxRSection.RetrieveColdCSectionMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_COLD_Z) = AddressOf cSxRSection.RetrieveColdZSectionMatFromSAP

        'cases with variables from catalog shapes 
        the_retrieve_mat_functions(eFramePropType.SECTION_DBLANGLE) = AddressOf cSxRSection.RetrieveDoubleAngleMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_DBCHANNEL) = AddressOf cSxRSection.RetrieveDoubleChannelMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_COLD_2C) = AddressOf cSxRSection.RetrieveDoubleChannelMatFromSAP
        the_retrieve_mat_functions(eFramePropType.SECTION_COLD_2L) = AddressOf cSxRSection.RetrieveDoubleAngleMatFromSAP

        'Joist			
        the_retrieve_mat_functions(eFramePropType.SECTION_JOIST) = AddressOf ProvideJoistMat

    End Sub

    ''' <summary>
    ''' Returns "None" for a property named "None" in any letter case without touching the model.
    ''' Types in the table use their own lookup; General and SD sections read the material from the
    ''' section definition; any other type returns PropMaterial at its initial value, since no call
    ''' fills it.
    ''' </summary>
    Public Shared Function GetMaterialName(ByVal model As cSapModel, ByVal PropName As String, ByVal ObjectName As String) As String
        If String.Compare(PropName, "None", True) = 0 Then Return "None"
        Dim ProfileType As eFramePropType = 0

        model.PropFrame.GetType(PropName, ProfileType)
        If the_retrieve_mat_functions.ContainsKey(ProfileType) Then
            Return the_retrieve_mat_functions(ProfileType).Invoke(model, PropName, ObjectName)
        End If

        Dim Area As Double = 0
        Dim t3 As Double = 0
        Dim t2 As Double = 0
        Dim As2 As Double = 0
        Dim As3 As Double = 0
        Dim Torsion As Double = 0
        Dim I22 As Double = 0
        Dim I33 As Double = 0
        Dim S22 As Double = 0
        Dim S33 As Double = 0
        Dim Z22 As Double = 0
        Dim Z33 As Double = 0
        Dim R22 As Double = 0
        Dim R33 As Double = 0

        Dim FileName As String = ""
        Dim PropMaterial As String = ""
        Dim Color As Integer = 0
        Dim Notes As String = ""
        Dim PropGUID As String = ""
        Dim NumberItems As Integer = 0
        Dim ShapeNames() As String = Nothing
        Dim MyType() As Integer = Nothing
        Dim DesignType As Integer = 0
        Dim ret As Integer = 0

        If ProfileType = eFramePropType.SECTION_GENERAL Then 'look for "General" material for autoselected list sections
            model.PropFrame.GetGeneral(PropName, FileName, PropMaterial, t3, t2, Area, As2, As3, Torsion, I22, I33, S22, S33, Z22, Z33, R22, R33, Color, Notes, PropGUID)
        ElseIf ProfileType = eFramePropType.SECTION_SD Then
            model.PropFrame.GetSDSection(PropName, PropMaterial, NumberItems, ShapeNames, MyType, DesignType, Color, Notes, PropGUID)
        End If

        If ret = 0 Then
            GetMaterialName = PropMaterial
        Else
            GetMaterialName = Nothing
        End If

    End Function

    ''' <summary>
    ''' Ignores the profile and object names: the first steel material in the model's list serves
    ''' all joists, or "Joist" when the list call fails or is empty.
    ''' </summary>
    Public Shared Function ProvideJoistMat(ByVal model As cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String

        If lookedForJoistMat Then Return joistMatName
        Dim arr() As String = Nothing
        Dim m As Integer = 0
        Dim ret As Integer = model.PropMaterial.GetNameList(m, arr, eMatType.MATERIAL_STEEL)
        lookedForJoistMat = True
        ' Or (not OrElse) evaluates all three tests, but arr(0) is only read when all are false,
        ' so an empty or missing list never indexes the array.
        joistMatName = If(ret <> 0 Or m = 0 Or arr Is Nothing, "Joist", arr(0))
        Return joistMatName
    End Function

    ''' <summary>
    ''' Returns the one-based index of a material in the export list, adding it on first sight. An
    ''' empty or null name, or a failed read from SAP, gives -1 without touching the counter;
    ''' matType is set on both the new and the cached path when the type is known.
    ''' </summary>
    Public Shared Function ProvideNo(ByVal model As cSapModel, ByVal matName As String, ByVal f As cEXRFile, ByRef matType As eMatType) As Integer
        If String.IsNullOrEmpty(matName) Then
            Return -1
        End If

        ' Names are trimmed before every lookup and store, so "Steel " and "steel" resolve to the
        ' same index.
        If exportedMaterialIndices.ContainsKey(Trim(matName)) Then
            If processedMaterialTypes.ContainsKey(Trim(matName)) Then
                matType = processedMaterialTypes.Item(Trim(matName))
            End If
            Return exportedMaterialIndices(Trim(matName))
        End If

        Dim newMat As New cRvtMaterial
        If Not newMat.InitFromSAPProperties(model, matName, matType) Then
            Return -1
        End If

        ' Example: with the counter at 2, the new material gets index 3, matching its position 3
        ' once PutMaterialsInArray writes the one-based arrays.
        f.NumberRevitMaterials += 1

        exportedMaterialsList.Add(newMat)
        exportedMaterialIndices.Item(Trim(matName)) = f.NumberRevitMaterials
        processedMaterialTypes.Item(Trim(matName)) = matType
        Return f.NumberRevitMaterials

    End Function

    ''' <summary>
    ''' Arrays are sized Count+1 with a blank placeholder at slot 0, so material j sits at index j.
    ''' The counter is reset to the list count afterwards, e.g. three materials leave
    ''' NumberRevitMaterials at 3.
    ''' </summary>
    Public Shared Sub PutMaterialsInArray(ByVal f As cEXRFile)
        ReDim f.RevitMaterials(exportedMaterialsList.Count)
        ReDim f.MaterialObjectNo(exportedMaterialsList.Count)
        f.RevitMaterials(0) = New cRvtMaterial
        f.MaterialObjectNo(0) = 0
        Dim j As Integer = 1
        For Each newMat As cRvtMaterial In exportedMaterialsList
            f.RevitMaterials(j) = newMat
            f.MaterialObjectNo(j) = j
            j = j + 1
        Next
        f.NumberRevitMaterials = j - 1
    End Sub

    ''' <summary>
    ''' Either an unknown ID or a name never processed by ProvideNo falls back to no-design.
    ''' </summary>
    Public Shared Function GetMaterialType(ByVal ID As Integer) As eMatType
        If Not materialIDsAndNames.ContainsKey(ID) Then
            Return eMatType.MATERIAL_NODESIGN
        End If
        Dim n As String = materialIDsAndNames(ID)
        If Not processedMaterialTypes.ContainsKey(n) Then
            Return eMatType.MATERIAL_NODESIGN
        End If
        Return processedMaterialTypes(n)
    End Function

    ''' <summary>
    ''' Must run on values produced by InitFromSAPProperties or read from the file: the multipliers
    ''' here are the reciprocals of the export factors, e.g. 4882.449245074804 ×
    ''' 0.00020481523714941947 ≈ 1, and they overwrite the fields in place. Returns False if the
    ''' material cannot be created or its properties fail to set, with a warning recorded.
    ''' </summary>
    Public Function ImportInSAP(ByVal model As cSapModel) As Boolean
        Dim ret As Integer = 0
        UnitWeight *= 0.006365826537466267
        ' Index 0 is skipped, matching the one-based layout of the property arrays.
        If YoungsModulus.Length > 1 Then
            For ii As Integer = 1 To YoungsModulus.Length - 1
                YoungsModulus(ii) *= 0.00020481523714941947
            Next
        End If
        If ShearModulus.Length > 1 Then
            For i As Integer = 1 To ShearModulus.Length - 1
                ShearModulus(i) *= 0.00020481523714941947
            Next
        End If

        BendingReinforcement *= 0.00020481523714941947
        ShearReinforcement *= 0.00020481523714941947
        ConcreteCompression *= 0.00020481523714941947
        SteelMinimumYieldStress *= 0.00020481523714941947
        SteelMinimumTensileStrength *= 0.00020481523714941947
        ' Aluminium and cold-formed materials were exported with code 2, so they are recreated
        ' here as steel.
        Select Case MaterialType
            Case 0 'no design	
                ret = ImportAsNoDesignInSAP(model)
            Case 1 'concrete
                ret = ImportAsConcreteInSAP(model)
            Case 2 'steel will also handle aluminium
                ret = ImportAsSteelInSAP(model)
            Case Else 'no design
                ret = ImportAsNoDesignInSAP(model)
        End Select

        If ret <> 0 Then Return False


        Dim E As Double
        Dim G As Double
        Dim vu As Double
        Dim a As Double

        Try
            ' The weight goes in only after the typed material exists, since the Set calls below
            ' address the material by name.
            model.PropMaterial.SetWeightAndMass(MaterialName, 1, UnitWeight)

            ' Isotropic constants are only written when at least one array has an index-1 entry;
            ' otherwise the defaults SAP gave the new material stay.
            If YoungsModulus.Count > 1 OrElse PoissonModulus.Count > 1 OrElse ThermalExpCoeff.Count > 1 OrElse ShearModulus.Count > 1 Then

                If Not IsRevitIsotropicMaterial Then
                    cEXRFile.AddWarning(String.Format("Orthotropic Material {0} imported as isotropic", MaterialName), ID)
                End If

                a = 0
                E = 0
                G = 0
                vu = 0
                ' Current SAP values are read first so any constant Revit did not supply is
                ' written back unchanged.
                model.PropMaterial.GetMPIsotropic(MaterialName, E, vu, a, G)

                If ThermalExpCoeff.Count > 1 Then
                    a = ThermalExpCoeff(1)
                End If
                If YoungsModulus.Count > 1 Then
                    E = YoungsModulus(1)
                End If
                If PoissonModulus.Count > 1 Then
                    vu = PoissonModulus(1)
                End If

                model.PropMaterial.SetMPIsotropic(MaterialName, E, vu, a)

                ' SetMPIsotropic takes no shear modulus, so G is read back as SAP now holds it and
                ' compared with Revit's value; a relative gap above cEXRFile.OnePercent only
                ' raises a warning.
                model.PropMaterial.GetMPIsotropic(MaterialName, E, vu, a, G)

                If ShearModulus.Count > 1 Then
                    If Math.Abs(ShearModulus(1)) > verySmallTol Then
                        If Math.Abs(G / ShearModulus(1) - 1) > cEXRFile.OnePercent Then
                            cEXRFile.AddWarning(String.Format("Revit-specified shear modulus {0} ignored for material {1} in SAP2000", ShearModulus(1), MaterialName), ID)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            cEXRFile.AddWarning("Unable to set material properties in SAP2000 due to " + ex.Message, ID)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Creates the concrete material, then writes compression strength, the lightweight flag and
    ''' shear reduction while passing back the stress-strain and other options SAP already holds.
    ''' Returns SAP's status code, so 0 means success.
    ''' </summary>
    Private Function ImportAsConcreteInSAP(ByVal model As cSapModel) As Integer
        Dim ret As Integer = 0
        Try

            ret = model.PropMaterial.SetMaterial(MaterialName, eMatType.MATERIAL_CONCRETE)
            If ret <> 0 Then
                cEXRFile.AddWarning("Unable to import material into SAP2000", ID)
                Return ret
            End If

            Dim m1 As Double = 0
            Dim m6 As Boolean = False
            Dim m7 As Double = 1
            Dim m8 As Integer = 0
            Dim m9 As Integer = 0
            Dim m10 As Double = 0
            Dim m11 As Double = 0
            Dim m12 As Double = 1
            Dim m13 As Double = 0
            Dim m14 As Double = 0

            model.PropMaterial.GetOConcrete_1(MaterialName, m1, m6, m7, m8, m9, m10, m11, m12, m13, m14)

            ' The lightweight flag was stored as 1.0 or 0.0 on export; any positive value turns it
            ' back on.
            ret = model.PropMaterial.SetOConcrete_1(MaterialName, ConcreteCompression, ConcreteLightWeight > 0, ConcreteShearStrengthReduction, m8, m9, m10, m11, m12, m13, m14)
            If ret <> 0 Then cEXRFile.AddWarning("Unable to set material properties of material in SAP2000", ID, , , MaterialName)
        Catch ex As Exception
            cEXRFile.AddWarning("Unable to import material into SAP2000 due to " + ex.Message, ID, , , MaterialName)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Only yield and tensile strength come from this object; expected yield, expected tensile and
    ''' the stress-strain parameters are read from the freshly created material and passed back
    ''' unchanged.
    ''' </summary>
    Private Function ImportAsSteelInSAP(ByVal model As cSapModel) As Integer
        Dim ret As Integer = 0
        Try
            ret = model.PropMaterial.SetMaterial(MaterialName, eMatType.MATERIAL_STEEL)

            If ret <> 0 Then
                cEXRFile.AddWarning("Unable to import material into SAP2000", ID)
                Return ret
            End If

            Dim Hfy As Double = 0
            Dim Hfu As Double = 0
            Dim Efy As Double = 0
            Dim Efu As Double = 0
            Dim s1 As Integer = 0
            Dim s2 As Integer = 0
            Dim s3 As Double = 0
            Dim s4 As Double = 0
            Dim s5 As Double = 0
            Dim s6 As Double = 0

            model.PropMaterial.GetOSteel_1(MaterialName, Hfy, Hfu, Efy, Efu, s1, s2, s3, s4, s5, s6)

            ret = model.PropMaterial.SetOSteel_1(MaterialName, SteelMinimumYieldStress, SteelMinimumTensileStrength, Efy, Efu, s1, s2, s3, s4, s5, s6)
            If ret <> 0 Then cEXRFile.AddWarning("Unable to set material properties of " + MaterialName + " in SAP2000", ID)
        Catch ex As Exception
            cEXRFile.AddWarning("Unable to set material properties of " + MaterialName + " in SAP2000 due to " + ex.Message, ID)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' A warning is added even on success, so the loss of design type is reported for every
    ''' material sent through this path.
    ''' </summary>
    Private Function ImportAsNoDesignInSAP(ByVal model As cSapModel) As Integer
        Dim ret As Integer = model.PropMaterial.SetMaterial(MaterialName, eMatType.MATERIAL_NODESIGN)

        If ret <> 0 Then
            cEXRFile.AddWarning("Unable to import material into SAP2000", ID, , , MaterialName)
        Else
            cEXRFile.AddWarning("Material imported as ""No design"" into SAP2000", ID, , , MaterialName)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Every call issues a new GUID. mt starts as no-design so the caller still gets a value if
    ''' GetType fails. Design types other than the five handled return False, which ProvideNo turns
    ''' into -1.
    ''' </summary>
    Public Function InitFromSAPProperties(ByVal model As cSapModel, ByVal n As String, ByRef mt As eMatType) As Boolean
        MaterialName = n
        GUIDS.ETABSGUID = Guid.NewGuid.ToString()
        mt = eMatType.MATERIAL_NODESIGN
        Dim symType As Integer = 0
        Dim ret As Integer = model.PropMaterial.GetType(MaterialName, mt, symType)
        If ret <> 0 Then
            Return False
        End If

        Select Case mt
            Case eMatType.MATERIAL_NODESIGN
                MaterialType = 0
                Return InitFromSAPIsotropicProperties(model)
            Case eMatType.MATERIAL_ALUMINUM
                Return InitFromSAPAluminiumProperties(model)
            Case eMatType.MATERIAL_COLDFORMED
                Return InitFromSAPColdFormedProperties(model)
            Case eMatType.MATERIAL_CONCRETE
                Return InitFromSAPConcreteProperties(model)
            Case eMatType.MATERIAL_STEEL
                Return InitFromSAPSteelProperties(model)
            Case Else
                Return False
        End Select

    End Function

    Private Function InitFromSAPAluminiumProperties(ByVal model As cSapModel) As Boolean
        MaterialType = 2
        If Not InitFromSAPIsotropicProperties(model) Then
            Return False
        End If

        Return True
    End Function

    Private Function InitFromSAPColdFormedProperties(ByVal model As cSapModel) As Boolean
        MaterialType = 2
        Dim bRet As Boolean = InitFromSAPIsotropicProperties(model)

        If Not bRet Then Return False


        Return True
    End Function

    ''' <summary>
    ''' Shared first step of every material kind. Moduli are scaled by 4882.449245074804, the
    ''' reciprocal of the import factor, and each value is copied into four slots so index 1 and the
    ''' agreement checks see identical values.
    ''' </summary>
    Private Function InitFromSAPIsotropicProperties(ByVal model As cSapModel) As Boolean
        Dim ret As Long
        Dim U1 As Double
        Dim e As Double
        Dim g As Double
        Dim vu As Double

        ' GetMPIsotropic returns a nonzero code on failure; If ret treats any nonzero code as
        ' True.
        ret = model.PropMaterial.GetMPIsotropic(MaterialName, e, vu, U1, g)
        If ret Then
            Return False
        End If

        e *= 4882.449245074804
        g *= 4882.449245074804

        YoungsModulus = {e, e, e, e}
        PoissonModulus = {vu, vu, vu, vu}
        ShearModulus = {g, g, g, g}
        ThermalExpCoeff = {U1, U1, U1, U1}

        Dim weight As Double = 0
        Dim mass As Double = 0
        Dim d1 As Double = 0
        Dim d2 As Double = 0
        Dim U2 As Double = 0
        Dim U3 As Double = 0

        ' Only the damping ratio is kept; the other damping outputs are discarded.
        model.PropMaterial.GetDamping(MaterialName, DampingRatio, d1, d2, U2, U3)

        ret = model.PropMaterial.GetWeightAndMass(MaterialName, weight, mass)
        ' Example: a SAP weight of 1 becomes about 157.09, which ImportInSAP's factor brings back
        ' to about 1.
        UnitWeight = weight * CSIxRevitToMetricUnitWeight / OneRevitForceUnitInKip
        If ret Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Calls the isotropic read first, so a concrete material only exports if its elastic constants
    ''' and weight could be read too.
    ''' </summary>
    Private Function InitFromSAPConcreteProperties(ByVal model As cSapModel) As Boolean
        MaterialType = 1

        Dim ret As Boolean = InitFromSAPIsotropicProperties(model)
        If Not ret Then
            Return False
        End If

        Dim lwConcOpt As Boolean = False
        Dim FcsFactor As Double = 1.0
        Dim SSType As Integer = 0
        Dim SSHysType As Integer = 0
        Dim StrainAtFcc As Double = 0.0
        Dim StrainUltimate As Double = 0.0
        Dim g As Double = 1.0
        Dim tau_max As Double = 0.0
        Dim tau_res As Double = 0.0

        Dim ret_int As Integer = model.PropMaterial.GetOConcrete_1(MaterialName, ConcreteCompression, lwConcOpt, ConcreteShearStrengthReduction, SSType, SSHysType, StrainAtFcc, StrainUltimate, g, tau_max, tau_res, 0.0)

        If ret_int Then
            Return False
        End If

        ' Same scale factor as the moduli, so ImportAsConcreteInSAP can undo it with the
        ' reciprocal.
        ConcreteCompression *= 4882.449245074804
        BendingReinforcement = 0
        ShearReinforcement = 0
        ResistanceCalcStrength = 0
        ConcreteLightWeight = If(lwConcOpt, 1.0, 0.0)
        Return True
    End Function

    ''' <summary>
    ''' Yield and tensile strength are read straight into the fields, then scaled like the moduli so
    ''' ImportInSAP can undo it.
    ''' </summary>
    Private Function InitFromSAPSteelProperties(ByVal model As cSapModel) As Boolean
        MaterialType = 2

        Dim ret As Boolean = InitFromSAPIsotropicProperties(model)

        If Not ret Then
            Return False
        End If

        Dim eFy As Double = 0.0
        Dim eFu As Double = 0.0
        Dim ss As Integer = 0
        Dim shys As Integer = 0
        Dim SHard As Double = 0
        Dim efSH As Double = 0.0
        Dim efR As Double = 0.0
        Dim le As Double = 0.0

        Dim ret_int As Integer = model.PropMaterial.GetOSteel_1(MaterialName, SteelMinimumYieldStress, SteelMinimumTensileStrength, eFy, eFu, ss, shys, SHard, efSH, efR, le)
        If ret_int Then
            Return False
        End If

        SteelMinimumYieldStress *= 4882.449245074804
        SteelMinimumTensileStrength *= 4882.449245074804
        ' Fixed at 1.0 on export rather than read from SAP.
        SteelReductionFactor = 1.0 'phi factor

        Return True

    End Function

    ''' <summary>
    ''' True when no array holds more than two entries. Otherwise entries from index 2 are compared
    ''' with index 1, skipping zeros; a zero reference skips the whole check. Example: YoungsModulus
    ''' {0, 200, 201, 0} is isotropic only if |201/200 − 1| = 0.005 is within cEXRFile.OnePercent.
    ''' </summary>
    Private ReadOnly Property IsRevitIsotropicMaterial() As Boolean
        Get
            If YoungsModulus.Count <= 2 AndAlso PoissonModulus.Count <= 2 AndAlso ThermalExpCoeff.Count <= 2 AndAlso ShearModulus.Count <= 2 Then Return True

            Dim modulus As Double? = Nothing
            If ThermalExpCoeff.Count > 2 Then
                modulus = ThermalExpCoeff(1)
            End If

            Dim Ymodulus As Double? = Nothing
            If YoungsModulus.Count > 2 Then
                Ymodulus = YoungsModulus(1)
            End If

            Dim Gmodulus As Double? = Nothing
            If ShearModulus.Count > 2 Then
                Gmodulus = ShearModulus(1)
            End If

            Dim Pmodulus As Double? = Nothing

            If PoissonModulus.Count > 2 Then
                Pmodulus = PoissonModulus(1)
            End If

            ' For Double, comparing with Nothing compares with zero, so a zero reference never
            ' becomes a divisor.
            If modulus.HasValue AndAlso (modulus.Value <> Nothing) Then
                For mm1 As Integer = 2 To ThermalExpCoeff.Count - 1
                    If ThermalExpCoeff(mm1) = Nothing Then Continue For
                    If Math.Abs(ThermalExpCoeff(mm1) / modulus.Value - 1) > cEXRFile.OnePercent Then Return False
                Next
            End If

            If Ymodulus.HasValue AndAlso (Ymodulus.Value <> Nothing) Then
                For mm2 As Integer = 2 To YoungsModulus.Count - 1
                    If YoungsModulus(mm2) = Nothing Then Continue For
                    If Math.Abs(YoungsModulus(mm2) / Ymodulus.Value - 1) > cEXRFile.OnePercent Then Return False
                Next
            End If

            If Gmodulus.HasValue AndAlso (Gmodulus.Value <> Nothing) Then
                For mm3 As Integer = 2 To ShearModulus.Count - 1
                    If ShearModulus(mm3) = Nothing Then Continue For
                    If Math.Abs(ShearModulus(mm3) / Gmodulus.Value - 1) > cEXRFile.OnePercent Then Return False
                Next
            End If

            If Pmodulus.HasValue AndAlso (Pmodulus.Value <> Nothing) Then
                For mm4 As Integer = 2 To PoissonModulus.Count - 1
                    If PoissonModulus(mm4) = Nothing Then Continue For
                    If Math.Abs(PoissonModulus(mm4) / Pmodulus.Value - 1) > cEXRFile.OnePercent Then Return False
                Next
            End If

            ' Reached only when every non-zero later entry lies within tolerance of its index-1
            ' value, so ImportInSAP raises no orthotropic warning.
            Return True
        End Get
    End Property

End Structure
