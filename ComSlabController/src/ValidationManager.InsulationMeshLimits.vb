' Runs three checks over the shared ProjectManager state: minimum insulation thickness for a fire
' period (two versions), mesh cover and mesh area. Each check reads the deck profile, concrete,
' loading and design-code settings from ProjectManager.Project, CurrentProfile and
' CurrentDesignCode, so those must be loaded before any check is called. A failing check builds
' one ErrorMessage and appends it to a MessageManager list: DesignErrorList for insulation and
' StructureErrorList for mesh. The return values differ. The insulation checks return True when
' they pass, while the mesh checks return True when they added a message and False when they added
' none or skipped.
Imports System.Windows.Forms
Imports System.Windows
Imports System.ComponentModel
Imports LORVARA.RPU.Client
Imports LORVARA.PRISAVIA
Imports ComSlabRes

Partial Public Module ValidationManager
    ''' <summary>
    ''' Matches the deck by Deck_EqName, Fire_Prd (minutes) and Slab_Type (0 or any other value) to
    ''' pick a minimum thickness, then compares that minimum with a depth derived from Slab_h and
    ''' Slab_hs. Both locals start at -1, which means "no table entry". An unmatched profile, period
    ''' or design code leaves InsulationThickness at -1 and skips the comparison, so the function
    ''' returns True. At most one error is added.
    ''' </summary>
    Public Function checkInsulationThicknessLimits_MelneNia() As Boolean
        Dim status As Boolean = True
        Dim SlabDepth As Single = -1
        Dim InsulationThickness As Single = -1
        If (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51+") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51") Then
            ' The 51 and 51+ profiles compare the full depth of slab plus screed and subtract
            ' nothing. Example: Slab_h 130, Slab_hs 0, 90 minutes, Slab_Type 0 gives 130 against a
            ' minimum of 110, so the check passes.
            SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs
            ' Fire_Prd must equal one of 30, 60, 90, 120, 180 or 240 exactly. Any other period
            ' leaves the thickness at -1, so no insulation error can be raised.
            If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 100
                Else
                    InsulationThickness = 100
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 100
                Else
                    InsulationThickness = 100
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 110
                Else
                    InsulationThickness = 105
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 125
                Else
                    InsulationThickness = 115
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 180 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 150
                Else
                    InsulationThickness = 135
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 240 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 170
                Else
                    InsulationThickness = 150
                End If
            End If
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia E60" Then
            ' The E60 profile takes 60 off the combined depth. Its table stops at 120 minutes, so
            ' 180 and 240 leave the thickness at -1 and pass.
            SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 60
            If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 60
                Else
                    InsulationThickness = 50
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 60
                Else
                    InsulationThickness = 60
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 70
                Else
                    InsulationThickness = 70
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 80
                Else
                    InsulationThickness = 80
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 80") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 60") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 46") Then
            ' Each inner If matches exactly one of the three names, so SlabDepth is always set in
            ' this branch. Example: the 80 profile with Slab_h 140 and Slab_hs 0 gives 140 - 80 =
            ' 60. At 90 minutes that is below the minimum of 70, so an error is raised.
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 60" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 60
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 80" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 80
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 46" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 46
            End If
            ' Insulation Thickness
            If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                ' The 46, 60 and 80 profiles share one table, so the profile affects only the
                ' depth subtracted above.
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 60
                Else
                    InsulationThickness = 50
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 60
                Else
                    InsulationThickness = 60
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 70
                Else
                    InsulationThickness = 70
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 80
                Else
                    InsulationThickness = 80
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 180 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 115
                Else
                    InsulationThickness = 100
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 240 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 130
                Else
                    InsulationThickness = 115
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 100") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225") Then
            ' Subtracts the height number from the profile name (100, 210 or 225) from slab plus
            ' screed, the same as the branch above.
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 100" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 100
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 210
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 225
            End If
            ' The design code name must be exactly "BS5950" or "Eurocode". Under any other code
            ' SlabDepth is computed but the thickness stays -1, so these profiles raise no
            ' insulation error. Periods above 120 minutes are skipped the same way.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" OrElse ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 60
                    Else
                        InsulationThickness = 50
                    End If
                ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 70
                    Else
                        InsulationThickness = 60
                    End If
                ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 80
                    Else
                        InsulationThickness = 70
                    End If
                ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 90
                    Else
                        InsulationThickness = 80
                    End If
                End If
            End If
        End If
        ' The left test keeps unmatched cases out. Whenever a thickness was found, its branch has
        ' also set SlabDepth, so a real depth is compared. Equality passes: a depth of exactly 110
        ' against 110 raises no error.
        If InsulationThickness <> -1 And SlabDepth < InsulationThickness Then
            Dim errMessage As New ErrorMessage()
            ' The minimum is written with Single.ToString, so a value such as 105 appears as
            ' "105".
            errMessage.Description = "The insulation thickness is less than the minimum value of " + InsulationThickness.ToString() + " mm. Please increase the slab depth or screed depth, or reduce the fire resistance period."
            errMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errMessage.Source = "Minimum Insulation Thickness"
            errMessage.Img = MessageManager.errorImg
            ' The error is tied to the Fire_Prd property, although the message also suggests
            ' changing slab or screed depth.
            errMessage.PropertyName = "Fire_Prd"
            MessageManager.DesignErrorList.Add(errMessage)
            status = False
        End If
        Return status
    End Function

    ''' <summary>
    ''' Mostly matches decks by Deck_Name rather than Deck_EqName. Several entries take their own
    ''' values when isNZ is set; isNZ comes from the Job_Props code string, not from
    ''' CurrentDesignCode. After the thickness test, a separate AS/NZS rule rejects any Slab_Type
    ''' other than 0, so one call can add two errors and return False even when the depth is
    ''' adequate.
    ''' </summary>
    Public Function checkInsulationThicknessLimits_ST() As Boolean
        Dim status As Boolean = True
        Dim SlabDepth As Single = -1
        Dim InsulationThickness As Single = -1
        ' Figure 5.14 Insulation thickness BS5950: Part(4) 1994
        Dim isNZ As Boolean = (ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327")
        ' A deck qualifies here if its Deck_Name is the 46 or 51+ profile, or if its Deck_EqName
        ' is the 51 profile. Here the 46 profile uses the full depth with nothing subtracted,
        ' unlike the other insulation check, which subtracts 46.
        If (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 46") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 51+") OrElse ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51" Then
            SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs
            If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    ' At 30 and 60 minutes this table requires 90 for both slab types, where the
                    ' other insulation check requires 100.
                    InsulationThickness = 90
                Else
                    InsulationThickness = 90
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 90
                Else
                    InsulationThickness = 90
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 110
                Else
                    InsulationThickness = 105
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 125
                Else
                    InsulationThickness = 115
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 180 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 150
                Else
                    InsulationThickness = 135
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 240 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 170
                Else
                    InsulationThickness = 150
                End If
            End If
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia SR" Then
            ' The SR profile uses the full depth. For Slab_Type 0 between 30 and 120 minutes, the
            ' minimum depends on isNZ. For example, 30 minutes needs 60 under AS/NZS and 75
            ' otherwise, while 120 minutes needs 120 under AS/NZS and 100 otherwise.
            SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs
            If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = If(isNZ, 60, 75)
                Else
                    InsulationThickness = 100
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = If(isNZ, 90, 75)
                Else
                    InsulationThickness = 100
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = If(isNZ, 100, 90)
                Else
                    InsulationThickness = 105
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = If(isNZ, 120, 100)
                Else
                    InsulationThickness = 115
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 180 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    ' At 180 minutes Slab_Type 0 needs 120, which is less than the 135 required
                    ' for other slab types. At 240 minutes the order reverses back to 170 against
                    ' 150.
                    InsulationThickness = 120
                Else
                    InsulationThickness = 135
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 240 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 170
                Else
                    InsulationThickness = 150
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 80") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 60") Then
            ' The 46 profile never reaches this branch because the first branch already caught it
            ' by Deck_Name.
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 60" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 60
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 80" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 80
            End If
            ' Insulation Thickness
            If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 60
                Else
                    InsulationThickness = 50
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    ' Outside AS/NZS, with Slab_Type 0, MelneNia 60 needs 10 mm more than MelneNia
                    ' 80 at 60, 90 and 120 minutes (70/60, 80/70, 90/80). Under AS/NZS the two
                    ' profiles share each value (65, 80, 90).
                    If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 60" Then
                        InsulationThickness = If(isNZ, 65, 70)
                    Else
                        InsulationThickness = If(isNZ, 65, 60)
                    End If
                Else
                    InsulationThickness = 60
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 60" Then
                        InsulationThickness = 80
                    Else
                        InsulationThickness = If(isNZ, 80, 70)
                    End If
                Else
                    InsulationThickness = 70
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 60" Then
                        InsulationThickness = 90
                    Else
                        InsulationThickness = If(isNZ, 90, 80)
                    End If
                Else
                    InsulationThickness = 80
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 180 Then
                ' From 180 minutes on, the 60 and 80 profiles share values again and isNZ has no
                ' effect.
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 115
                Else
                    InsulationThickness = 100
                End If
            ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 240 Then
                If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                    InsulationThickness = 130
                Else
                    InsulationThickness = 115
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 100") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 210") OrElse (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 225") Then
            ' Takes the profile height off slab plus screed, the same as in the other insulation
            ' check.
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 100" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 100
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 210" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 210
            End If
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 225" Then
                SlabDepth = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h + ProjectManager.Project.Loading.UDL.Slab_hs - 225
            End If
            ' Wider than the _MelneNia version: IsECOrASNZS also lets AS/NZS designs use this
            ' table.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" OrElse ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
                ' Only periods up to 120 minutes are listed, so 180 and 240 leave the thickness at
                ' -1 and pass for these profiles.
                If ProjectManager.Project.Design.FireDes.Fire_Prd = 30 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 60
                    Else
                        InsulationThickness = 50
                    End If
                ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 60 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 70
                    Else
                        InsulationThickness = 60
                    End If
                ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 90 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 80
                    Else
                        InsulationThickness = 70
                    End If
                ElseIf ProjectManager.Project.Design.FireDes.Fire_Prd = 120 Then
                    If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = 0 Then
                        InsulationThickness = 90
                    Else
                        InsulationThickness = 80
                    End If
                End If
            End If
        End If
        ' Uses the same pass rule as the other check: an unmatched entry is skipped, and a depth
        ' equal to the minimum passes.
        If InsulationThickness <> -1 And SlabDepth < InsulationThickness Then
            Dim errMessage As New ErrorMessage()
            errMessage.Description = "The insulation thickness is less than the minimum value of " + InsulationThickness.ToString() + " mm. Please increase the slab depth or screed depth, or reduce the fire resistance period."
            errMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errMessage.Source = "Minimum Insulation Thickness"
            errMessage.Img = MessageManager.errorImg
            errMessage.PropertyName = "Fire_Prd"
            MessageManager.DesignErrorList.Add(errMessage)
            status = False
        End If

        ' new check on as something slab type
        If isNZ And ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type <> 0 Then
            ' Runs whatever the thickness result was. For example, an AS/NZS job with Slab_Type 1
            ' and an adequate depth still gets this error and returns False.
            Dim errMessage As New ErrorMessage()
            errMessage.Description = "Light-weight concrete is not support."
            errMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errMessage.Source = "Minimum Insulation Thickness"
            errMessage.Img = MessageManager.errorImg
            errMessage.PropertyName = "Fire_Prd"
            MessageManager.DesignErrorList.Add(errMessage)
            status = False
        End If

        Return status
    End Function

    ''' <summary>
    ''' Returns False at once unless the reinforcement is steel mesh. Otherwise it sorts Mesh_cover
    ''' into bands built from the bar diameter and layer count. A cover below the minimum or above
    ''' the maximum is an Error, and the two nesting bands are Warnings. At most one message is
    ''' added to StructureErrorList, and True means a message was added, whether Error or Warning.
    ''' The ElseIf order matters: the minimum test runs first, then the maximum, so a cover that is
    ''' too deep gets the error even if it also falls in a warning band.
    ''' </summary>
    Public Function checkMeshCoverLimits() As Boolean
        If (ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType <> ReinforcementType.SteelMesh) Then
            Return False
        End If
        ' These texts also serve as category keys, compared by value at the end, so the four
        ' strings must stay distinct.
        Dim MeshCoverBelow15mm As String = "The specified cover cannot be achieved with the mesh. Please increase the mesh cover."
        Dim MeshCoverExceeds As String = "The specified cover cannot be achieved with the mesh. Either reduce the cover, increase the slab thickness, or try a shallower profile."
        Dim MeshCoverBetween15mmAndDraw As String = "Nesting of mesh and use of lacing bars may be required for the construction of the slab. Would you like to proceed?"
        Dim MeshCoverBetween20mmAndSpace As String = "Nesting of mesh may be required for construction of the slab. Would you like to proceed?"
        ' Extra allowance taken off the maximum cover: 15 for the 60 and 80 profiles and 0 for all
        ' others.
        Dim ex_h As Single = -1
        '60mm and 80mm
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 60" Or ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 80" Then
            ex_h = 15
        Else
            ex_h = 0
        End If
        ' An empty Description means no finding. The cover bands below either leave it empty or
        ' set exactly one text.
        Dim err As New ErrorMessage()
        err.Source = "Mesh or Fiber"
        err.PropertyName = "Mesh_cover"
        err.Description = String.Empty
        Dim cover As Single = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover
        Dim meshtype As MeshEnumType = ProjectManager.GetMeshEnumType(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type)
        ' The diameter is converted to a 16-bit integer, so every band limit below is a multiple
        ' of a whole-number diameter.
        Dim dia As Integer = System.Convert.ToInt16(meshtype.Diameter)
        Dim layer As Integer = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_layer

        ' Worked example with one layer and dia 8. The minimum is max(15, 16) = 16. The "nesting
        ' and lacing" warning covers 16 up to (not including) 24, and the "nesting" warning covers
        ' 24 up to 32. The maximum, with Slab_h 150, deck_h 60 and ex_h 15, is 150 - 60 - 16 - 15
        ' = 59, so a cover of 60 is an error.
        If layer = 1 Then
            ' The 15 floor applies to a single layer only. With dia 6 the minimum becomes 15, not
            ' 12, and the first warning band then runs from 15 up to 18.
            If cover < Math.Max(15, 2 * dia) Then
                err.Description = MeshCoverBelow15mm
            ElseIf (cover > ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h - (2 * dia) - ex_h) Then
                err.Description = MeshCoverExceeds
            ElseIf (cover >= Math.Max(15, 2 * dia) And cover < 3 * dia) Then
                err.Description = MeshCoverBetween15mmAndDraw
            ElseIf (cover >= 3 * dia And cover < 4 * dia) Then
                err.Description = MeshCoverBetween20mmAndSpace
            End If
        Else
            ' With two or more layers there is no 15 floor: the minimum is 3 × dia, and the
            ' maximum takes 3 × dia off the depth above the deck instead of 2 × dia.
            If cover < 3 * dia Then
                err.Description = MeshCoverBelow15mm
            ElseIf (cover > ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h - (3 * dia) - ex_h) Then
                err.Description = MeshCoverExceeds
            ElseIf (cover >= 3 * dia And cover < 5 * dia) Then
                err.Description = MeshCoverBetween15mmAndDraw
            ElseIf (cover >= 5 * dia And cover < Math.Min(50, 8 * dia)) Then
                err.Description = MeshCoverBetween20mmAndSpace
            ElseIf cover = 50 Then
                err.Description = MeshCoverBetween20mmAndSpace
            End If
        End If

        ' An empty Description matches neither pair and falls through to return False. A caller
        ' cannot tell an Error from a Warning by the return value; it must read the Type on the
        ' list entry.
        If err.Description = MeshCoverBelow15mm Or err.Description = MeshCoverExceeds Then
            err.Type = ErrorMessage.ErrorType.Error.ToString()
            err.Img = MessageManager.errorImg
            MessageManager.StructureErrorList.Add(err)
            Return True
        ElseIf err.Description = MeshCoverBetween15mmAndDraw Or err.Description = MeshCoverBetween20mmAndSpace Then
            err.Type = ErrorMessage.ErrorType.Warning.ToString()
            err.Img = MessageManager.warningImg
            MessageManager.StructureErrorList.Add(err)
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns False at once unless the reinforcement is steel mesh. meshArea is the per-layer area
    ''' of the mesh type times the layer count. BS5950 uses one of two percentage minimums, and
    ''' every other code uses the 0.3%, 0.4% or 0.2% tests, with extra AS/NZS tests. Each later
    ''' failing test overwrites Description, so only the last failure's text survives. When anything
    ''' fails, one Error is added and the function returns True.
    ''' </summary>
    Public Function checkMeshAreaLimits() As Boolean
        If (ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType <> ReinforcementType.SteelMesh) Then
            Return False
        End If
        Dim err As New ErrorMessage()
        err.Source = "Mesh or Fiber"
        err.PropertyName = "Mesh_area"
        err.Description = String.Empty
        Dim meshtype As MeshEnumType = ProjectManager.GetMeshEnumType(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type)
        Dim layer As Integer = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_layer
        ' Example: two layers of a type with area 142 give a meshArea of 284.
        Dim meshArea As Single = layer * meshtype.Area
        If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            Dim hasSubLoading As Boolean = False
            ' Any positive count of parallel, perpendicular or point loads selects the 0.2% test
            ' above the ribs. With no such loads, the 0.1% gross-section test applies instead.
            If (ProjectManager.Project.Loading.NumberOfParralel > 0 Or ProjectManager.Project.Loading.NumberOfPerpendicular > 0 Or ProjectManager.Project.Loading.NumberOfPoint > 0) Then
                ' Loads Ordinary reinforcment
                hasSubLoading = True
            End If
            ' 2 × (Slab_h - deck_h) is 0.2% of the concrete above the deck over a 1000 mm width.
            ' Slab_h 150 and deck_h 60 give 180.
            Dim minimumArea1 As Single = 2 * (ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h)
            ' Adds the area above the deck over a 1000 mm width to deck_h × (deck_st - deck_wcr +
            ' deck_wtr) × 1000 / (2 × deck_st). Example: Slab_h 150, deck_h 60, deck_st 300,
            ' deck_wcr 100, deck_wtr 150 gives 90000 + 60 × 583.33 = 125000. This is Single
            ' arithmetic, so a deck_st of zero gives an infinite value rather than an exception.
            Dim minimumArea2 As Single = (ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h) * 1000 + ProjectManager.CurrentProfile.deck_h * (ProjectManager.CurrentProfile.deck_st - ProjectManager.CurrentProfile.deck_wcr + ProjectManager.CurrentProfile.deck_wtr) * 1000 / (2 * ProjectManager.CurrentProfile.deck_st)
            ' Takes 0.1% of that area, so the worked example needs 125.
            Dim minimumArea2_m As Single = 0.1 / 100 * minimumArea2
            ' The areas are written with Single.ToString, so fractional minimums can show several
            ' decimals.
            Dim MeshArea1 As String = "Mesh area provided is less than 0.2% of the cross sectional area of the concrete above the ribs (see BS5950: Part(4) 1994: Clause 6.9). The minimum mesh area required is " + minimumArea1.ToString() + " mm²."
            Dim MeshArea2 As String = "Mesh area provided is less than 0.1% of the gross cross sectional area of the concrete at the supports (see BS5950: Part(4)n1994: Clause 6.8). The minimum mesh area required is " + minimumArea2_m.ToString() + " mm²."
            If hasSubLoading Then
                If meshArea < minimumArea1 Then
                    err.Description = MeshArea1
                End If
            Else
                If meshArea < minimumArea2_m Then
                    err.Description = MeshArea2
                End If
            End If

        Else
            ' Covers every code name other than BS5950, including Eurocode and AS/NZS 2327.
            Dim hasMidBeam As Boolean = False
            ' hasMidBeam selects the 0.4% minimum instead of 0.2%. A MelneNia 225 double span on a
            ' non-solid-block deck also sets it.
            If (ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType = ConcreteSpanType.SingleSpan Or ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType = ConcreteSpanType.DoubleSpan) And ProjectManager.Project.ComdeckStructure.Span.Deck_Prop <> ConcreteType.SolidBlock Then
                hasMidBeam = True
            End If
            If (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225") And (ProjectManager.Project.ComdeckStructure.Span.ConType = ConcreteSpanType.DoubleSpan) And ProjectManager.Project.ComdeckStructure.Span.Deck_Prop <> ConcreteType.SolidBlock Then
                hasMidBeam = True
            End If
            ' Per 1000 mm width these are 0.4%, 0.2% and 0.3% of the depth above the deck. A depth
            ' of 90 above the deck gives 360, 180 and 270.
            Dim minimumArea1 As Single = 4 * (ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h)
            Dim minimumArea2 As Single = 2 * (ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h)
            Dim minimumArea3 As Single = 3 * (ProjectManager.Project.ComdeckStructure.Concrete.Slab_h - ProjectManager.CurrentProfile.deck_h)
            ' Placeholder {0} takes the percentage text and {1} the minimum area. The AS/NZS text
            ' below drops the clause reference but keeps both placeholders.
            Dim MeshArea1 As String = "Mesh area provided is less than {0}% of the cross sectional area of the concrete above the ribs (see EN 1994-1-1 clause 9.8.1 (2)). The minimum mesh area required is {1} mm²."
            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                MeshArea1 = "Mesh area provided is less than {0}% of the cross sectional area of the concrete above the ribs. The minimum mesh area required is {1} mm²."
            End If

            ' Min Mesh Area 3
            If MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.Ralrinex AndAlso ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" _
                AndAlso ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 210" _
                AndAlso meshArea < minimumArea3 Then
                ' The mesh-area test is part of this condition. A MelneNia 210 mesh that meets 0.3%
                ' therefore still goes on to the 0.4% or 0.2% tests below.
                err.Description = String.Format(MeshArea1, "0.3", minimumArea3.ToString())
            ElseIf hasMidBeam Then
                If meshArea < minimumArea1 Then
                    ' hasMidBeam selects the stricter 0.4% minimum. A mesh that fails it gets this
                    ' message. A mesh that passes it is not then tested against 0.2%.
                    err.Description = String.Format(MeshArea1, "0.4", minimumArea1.ToString())
                End If
            Else
                If meshArea < minimumArea2 Then
                    ' The 0.2% test runs only when the 0.3% condition did not hold and hasMidBeam
                    ' is False.
                    err.Description = String.Format(MeshArea1, "0.2", minimumArea2.ToString())
                End If
            End If


            ' Uses Slab_h alone, with no screed and no deck height, as the depth for the AS/NZS
            ' table below.
            Dim slabDepth As Double = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h
            Dim minimumArea0 As Double = 0

            ' Each band's upper bound is included. For example, 150 needs 175 and 151 needs 225. A
            ' depth above 300 leaves minimumArea0 at 0, which skips the table test.
            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                If slabDepth <= 125 Then
                    minimumArea0 = 135
                ElseIf slabDepth <= 150 Then
                    minimumArea0 = 175
                ElseIf slabDepth <= 175 Then
                    minimumArea0 = 225
                ElseIf slabDepth <= 225 Then
                    minimumArea0 = 290
                ElseIf slabDepth <= 300 Then
                    minimumArea0 = 350
                End If

                ' When it fails, this replaces any percentage message already set, so only the
                ' table minimum is reported.
                If minimumArea0 <> 0 And minimumArea0 > meshArea Then
                    err.Description = String.Format("Mesh area provided is less than {0} mm²/m (see AS/NZS 2327, Table 2.2.1).", minimumArea0.ToString())
                End If


                ' SupportedLayers is searched for the layer count as text, for example "2". This
                ' test runs last, so its message replaces every earlier one.
                If Not meshtype.SupportedLayers.Contains(CStr(layer)) Then
                    err.Description = String.Format("{0} does not support {1} layers", meshtype.DisplayValue, layer)
                End If

            End If
        End If

        ' Only Errors come from this check. Any non-empty Description means one entry is added and
        ' the function returns True.
        If err.Description <> String.Empty Then
            err.Type = ErrorMessage.ErrorType.Error.ToString()
            err.Img = MessageManager.errorImg
            MessageManager.StructureErrorList.Add(err)
            Return True
        Else
            Return False
        End If
    End Function

End Module
