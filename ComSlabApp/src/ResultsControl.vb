' Fills a results panel from the project held by ProjectManager. It shows the overall maximum
' unity factor with a pass or fail picture, a description of the deck sheeting, and one
' unity-factor label per design criterion for four named stages. InitResult walks the project's
' stages, matches stages and criteria by exact name strings, and writes each value through
' getValueAsString into a fixed label. Any value above 1.0 is coloured red. It finishes by calling
' InitSummuryGrid, which redoes the overall summary with colouring. ClearResult only asks
' ProjectManager to reset its factors and leaves the labels as they are.
Imports ComSlabController
Imports Infragistics.Win.UltraWinGrid

Public Class ResultsControl

    ''' <summary>
    ''' InitUI runs after InitializeComponent, so any setup it does can rely on the designer-created
    ''' controls already existing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitUI()

    End Sub

    Public Sub LoadData()

    End Sub


    Private Sub InitUI()

    End Sub

    Private Sub resultGrid_InitializeLayout(sender As Object, e As InitializeLayoutEventArgs)

    End Sub

#Region "result page"

    ''' <summary>
    ''' Sets the overall summary from ProjectManager.MaxUnityFactor. The picture taken from
    ''' Project.Pass is always replaced by the passed or failed resource, chosen by the 1.0
    ''' threshold.
    ''' </summary>
    Private Sub InitSummuryGrid()
        m_overAllMaxUFLbl.Text = Math.Round(ProjectManager.MaxUnityFactor, 2)
        Dim resultCount As Integer = 0
        m_overAllPassPic.Image = ProjectManager.Project.Pass
        ' The threshold is strictly greater than 1.0. A factor of 1.004 rounds to a label text of
        ' 1, yet it still counts as a failure and is shown in red.
        If ProjectManager.MaxUnityFactor > 1.0 Then
            resultCount = 1
        End If
        If resultCount > 0 Then
            m_overAllPassPic.Image = My.Resources.BrimelixResources.failed
            m_overAllMaxUFLbl.Appearance.ForeColor = Color.FromArgb(227, 27, 34)
        Else
            m_overAllPassPic.Image = My.Resources.BrimelixResources.passed
            m_overAllMaxUFLbl.Appearance.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no project is loaded. Otherwise the labels keep whatever they showed
    ''' before.
    ''' </summary>
    Public Sub InitResult()

        If ProjectManager.Project IsNot Nothing Then
            ' This block sets the overall label and picture without colour. InitSummuryGrid at the
            ' end sets them again, this time with colour.
            m_overAllMaxUFLbl.Text = Math.Round(ProjectManager.MaxUnityFactor, 2)
            Dim resultCount As Integer = 0
            m_overAllPassPic.Image = ProjectManager.Project.Pass
            If ProjectManager.MaxUnityFactor > 1.0 Then
                resultCount = 1
            End If
            If resultCount > 0 Then
                m_overAllPassPic.Image = My.Resources.BrimelixResources.failed
            Else
                m_overAllPassPic.Image = My.Resources.BrimelixResources.passed

            End If
            ' Builds the deck description by joining name, thickness and Deck_Py with " - "
            ' separators.
            passLbl.Text = ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name & " - " & ProjectManager.Project.ComdeckStructure.Sheeting.Thickness.ToString & " - " & ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Py
            ' Stages and criteria are matched on exact, case-sensitive names. A stage or criterion
            ' with any other name is skipped, and its label keeps its previous text and colour.
            For Each stage As SciStage In ProjectManager.Project.Stages.stageList
                Dim criteriaColor As Color
                If stage.Name = "Construction stage" Then
                    ' The colour is worked out fresh for each criterion before the name match. A
                    ' UF of exactly 1.0 stays black.
                    For Each criteria As SciCriteria In stage.Criterias
                        If criteria.UF > 1.0 Then
                            criteriaColor = Color.FromArgb(227, 27, 34)
                        Else
                            criteriaColor = Color.Black
                        End If
                        If criteria.Criteria = "Deck bending resistance check" Then
                            m_aLbl.Text = getValueAsString(criteria.UF)
                            m_aLbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Deck vertical shear resistance check" Then
                            m_blbl.Text = getValueAsString(criteria.UF)
                            m_blbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Deck web crushing resistance check" Then
                            m_clbl.Text = getValueAsString(criteria.UF)
                            m_clbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Interaction of bending moment and shear" Then
                            m_dlbl.Text = getValueAsString(criteria.UF)
                            m_dlbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Interaction of bending moment and web crushing" Then
                            m_elbl.Text = getValueAsString(criteria.UF)
                            m_elbl.Appearance.ForeColor = criteriaColor
                        End If
                    Next
                    ' The stage maximum is rounded here directly, not through getValueAsString. A
                    ' zero or NaN maximum is therefore never shown as N/A.
                    m_ConstructionMaxUfValueLbl.Text = Math.Round(stage.MaxUF, 2)
                    If stage.MaxUF > 1.0 Then
                        m_ConstructionMaxUfValueLbl.Appearance.ForeColor = Color.FromArgb(227, 27, 34)
                    Else
                        m_ConstructionMaxUfValueLbl.Appearance.ForeColor = Color.Black
                    End If

                    ' Unlike the overall summary, the stage picture comes straight from stage.Pass
                    ' rather than from the UF threshold.
                    m_constructionPassPic.Image = stage.Pass


                ElseIf stage.Name = "Normal stage" Then
                    For Each criteria As SciCriteria In stage.Criterias
                        If criteria.UF > 1.0 Then
                            criteriaColor = Color.FromArgb(227, 27, 34)
                        Else
                            criteriaColor = Color.Black
                        End If
                        If criteria.Criteria = "Slab bending resistance check" Then
                            m_flbl.Text = getValueAsString(criteria.UF)
                            m_flbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Shear bond resistance check" Then
                            m_gLbl.Text = getValueAsString(criteria.UF)
                            m_gLbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Vertical shear resistance check" Then
                            m_hlbl.Text = getValueAsString(criteria.UF)
                            m_hlbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Punching shear check" Then
                            m_plbl.Text = getValueAsString(criteria.UF)
                            m_plbl.Appearance.ForeColor = criteriaColor
                        End If
                    Next
                    m_NormalMaxUfValueLbl.Text = Math.Round(stage.MaxUF, 2)
                    If stage.MaxUF > 1.0 Then
                        m_NormalMaxUfValueLbl.Appearance.ForeColor = Color.FromArgb(227, 27, 34)
                    Else
                        m_NormalMaxUfValueLbl.Appearance.ForeColor = Color.Black
                    End If
                    m_NormalPassPic.Image = stage.Pass


                ElseIf stage.Name = "Serviceability stage" Then
                    For Each criteria As SciCriteria In stage.Criterias
                        If criteria.UF > 1.0 Then
                            criteriaColor = Color.FromArgb(227, 27, 34)
                        Else
                            criteriaColor = Color.Black
                        End If
                        ' The expected name includes a trailing colon. A criterion name without it
                        ' would leave this label unfilled.
                        If criteria.Criteria = "Deck deflection during construction:" Then
                            m_iLbl.Text = getValueAsString(criteria.UF)
                            m_iLbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Imposed load deflection check" Then
                            m_jLbl.Text = getValueAsString(criteria.UF)
                            m_jLbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Total deflection check" Then
                            m_kLbl.Text = getValueAsString(criteria.UF)
                            m_kLbl.Appearance.ForeColor = criteriaColor
                        ElseIf criteria.Criteria = "Natural frequency check" Then
                            m_lLbl.Text = getValueAsString(criteria.UF)
                            m_lLbl.Appearance.ForeColor = criteriaColor
                        End If
                    Next
                    m_ServiceabilityMaxUFValueLbl.Text = Math.Round(stage.MaxUF, 2)
                    If stage.MaxUF > 1.0 Then
                        m_ServiceabilityMaxUFValueLbl.Appearance.ForeColor = Color.FromArgb(227, 27, 34)
                    Else
                        m_ServiceabilityMaxUFValueLbl.Appearance.ForeColor = Color.Black
                    End If
                    m_serviceabilityPassPic.Image = stage.Pass

                ElseIf stage.Name = "Fire stage" Then
                    For Each criteria As SciCriteria In stage.Criterias
                        If criteria.UF > 1.0 Then
                            criteriaColor = Color.FromArgb(227, 27, 34)
                        Else
                            criteriaColor = Color.Black
                        End If
                        ' The fire stage has only one criterion label, so any other fire criterion
                        ' is ignored apart from its effect on stage.MaxUF.
                        If criteria.Criteria = "Fire design" Then
                            m_mLbl.Text = getValueAsString(criteria.UF)
                            m_mLbl.Appearance.ForeColor = criteriaColor
                        End If
                    Next
                    m_FireMaxUFValueLbl.Text = Math.Round(stage.MaxUF, 2)
                    If stage.MaxUF > 1.0 Then
                        m_FireMaxUFValueLbl.Appearance.ForeColor = Color.FromArgb(227, 27, 34)
                    Else
                        m_FireMaxUFValueLbl.Appearance.ForeColor = Color.Black
                    End If
                    m_firePassPic.Image = stage.Pass

                End If

            Next
            ' Runs after the stage loop to set the overall label, picture and colour for the
            ' summary area.
            InitSummuryGrid()
        End If
    End Sub

#End Region

    Public Sub ClearResult()
        ' Only the factors held by ProjectManager are reset. The displayed labels and pictures
        ' stay until InitResult runs again.
        ProjectManager.ResetFactors()


    End Sub


    ''' <summary>
    ''' Rounds to two decimals before formatting with the current culture, so 0.456 becomes "0.46".
    ''' Under the Eurocode or AS/NZS 2327 design codes, a rounded zero or NaN is shown as "N/A". For
    ''' example, 0.004 rounds to 0 and becomes "N/A", while under any other code it shows "0".
    ''' </summary>
    Function getValueAsString(value As Single) As String

        value = Math.Round(value, 2)
        Dim valueAsString As String = value.ToString
        ' Or evaluates both name comparisons, so CurrentDesignCode must not be Nothing whenever
        ' this is called.
        If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            If value = 0 Then
                valueAsString = "N/A"
            ElseIf Single.IsNaN(value) Then
                valueAsString = "N/A"
            End If
        End If
        Return valueAsString
    End Function

End Class
