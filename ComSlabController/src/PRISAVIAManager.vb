' Runs one slab design analysis: it copies the current project's inputs into a calculation engine
' object, runs the engine, and turns its results into the project's stage and criteria lists.
' Analyze drives the sequence. It creates a fresh engine object, SetData and its helpers push
' code, material, span, load, profile and fire inputs, the engine's analyse and print steps run,
' GetData reads the ufs_ result fields back into four stages, and CalcGraphics prepares plotting
' data. Every helper works on the one engine instance exposed by PrisaviaProject, and several read
' back values an earlier helper wrote into it, so the call order inside SetData matters. Errors
' are shown in message boxes, and Analyze returns False for engine errors and for any exception
' that reaches it.
#Region " Imports "

Imports PRISAVIA.PRISAVIA_DLL
Imports System.Reflection
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions

#End Region

#Region "PRISAVIAManager"

''' <summary>
''' Class PRISAVIAManager
''' </summary>
''' <remarks></remarks>
Public Module PRISAVIAManager

#Region " Variables "


    ''' <summary>
    ''' Backing store for PrisaviaProject. As a module field it is one instance shared by every
    ''' caller in the process, and Analyze replaces it at the start of each run.
    ''' </summary>
    Private m_prisavia As PRISAVIA.PRISAVIA_DLL.PRISAVIA

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the PRISAVIA project.
    ''' </summary>
    ''' <value>The PRISAVIA project.</value>
    Public Property PrisaviaProject As PRISAVIA.PRISAVIA_DLL.PRISAVIA
        Get
            ' The object is created on first read, so the getter never returns Nothing, even after
            ' the setter was given Nothing; that next read builds a new, empty engine object.
            If m_prisavia Is Nothing Then
                m_prisavia = New PRISAVIA.PRISAVIA_DLL.PRISAVIA
            End If

            Return m_prisavia
        End Get
        Set(ByVal value As PRISAVIA.PRISAVIA_DLL.PRISAVIA)
            m_prisavia = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Analyzes this instance.
    ''' </summary>
    ''' <returns><c>true</c> if this instance is Analyzed, <c>false</c> otherwise.</returns>
    Public Function Analyze() As Boolean
        ProjectManager.ResetFactors()
        ' A new engine object is made for every run, so every input, including the rows passed
        ' through the add calls, is supplied anew from the project and nothing held by the
        ' previous engine object carries over.
        PrisaviaProject = New PRISAVIA.PRISAVIA_DLL.PRISAVIA

        Try

            ' SetData runs inside the Try, so a parse failure in any input helper, such as an
            ' unreadable concrete class, is caught below, shown as a message and turned into a
            ' False result.
            SetData()

            '----------------------- Set PRISAVIA properties ------------------------------

            'Get object type
            Dim ty As Type = PrisaviaProject.GetType

            'Get properties types
            Dim properties() As PropertyInfo = ty.GetProperties()

            ' Debug.WriteLine is compiled only into debug builds, and its argument, including the
            ' reflection GetValue call, is dropped with it, so these dumps do no work in release
            ' builds.
            Debug.WriteLine("PRISAVIA Properties before analysis")
            For Each prop As PropertyInfo In properties
                ' Getters that throw, and values CStr cannot convert, are swallowed one property
                ' at a time, so a single bad property does not end the dump.
                Try
                    Debug.WriteLine(prop.Name & ":" & CStr(prop.GetValue(PrisaviaProject, Nothing)))
                Catch ex As Exception

                End Try
            Next

            ' The engine computes its results from the values set above; whether it succeeded is
            ' read afterwards from Error_Code, not from a return value.
            PrisaviaProject.analyse()

            Dim tp As Type = PrisaviaProject.GetType
            Dim prop_int As PropertyInfo() = ty.GetProperties()
            Debug.WriteLine("PRISAVIA Properties after analysis")
            For Each prop As PropertyInfo In prop_int
                Try
                    Debug.WriteLine(prop.Name & ":" & CStr(prop.GetValue(PrisaviaProject, Nothing)))
                Catch ex As Exception

                End Try
            Next

            '---------------------------------------------------------------------------------
            'Get the modular ratio value calculated by the PRISAVIA DLL
            If ProjectManager.Project.ComdeckStructure.Concrete.Auto_modular_ratio Then

                'PRISAVIA DLL returns modular ratio, however Modular Ratio is modifiable value field in the combeck structure, 
                'therefore value of 'Slab_alpha' is returned by the PRISAVIA DLL

                Dim wasChanged As Boolean = ProjectManager.ProjectChanged
                ' UpdateSlabAlpha is invoked only when it has been assigned, so without a listener
                ' the engine's slab_alpha is not copied back into the project. This readback
                ' happens before Error_Code is checked, so it also runs when analyse reported an
                ' error.
                If Not ProjectManager.UpdateSlabAlpha Is Nothing Then
                    ProjectManager.UpdateSlabAlpha(PrisaviaProject.slab_alpha)
                End If
                ProjectManager.ProjectChanged = wasChanged 'The project won't be set to changed when the Slab_alpha field gets auto filled

            End If

            ' A non-zero Error_Code stops the run before printCS, GetData and CalcGraphics, so the
            ' project's stage list keeps whatever it held before this call.
            If PrisaviaProject.Error_Code <> 0 Then
                MsgBox(PrisaviaProject.Error_Code & ": " & PrisaviaProject.Error_Message & vbNewLine _
                       & "Source: " & PrisaviaProject.Error_Source _
                       , MsgBoxStyle.Critical, "Galvotros test harness")
                Return False

            End If

            PrisaviaProject.printCS()

            ' Error_Code is read again after printCS, so an error reported at that step also stops
            ' the run before any results are extracted.
            If PrisaviaProject.Error_Code <> 0 Then
                MsgBox(PrisaviaProject.Error_Code & ": " & PrisaviaProject.Error_Message & vbNewLine _
                       & "Source: " & PrisaviaProject.Error_Source _
                       , MsgBoxStyle.Critical, "Galvotros test harness")
                Return False

            End If
            PrisaviaProject.printNS()
            '----------------------- Get PRISAVIA data ------------------------------
            GetData()

            '---------------------- Update Graphical data --------------------------
            Dim result As Boolean = PrisaviaProject.CalcGraphics(51)
            ' Unlike the earlier steps, graphics success comes from the return value of
            ' CalcGraphics. By this point GetData has already replaced the project's stages, so
            ' they hold this run's results even when Analyze returns False here.
            If Not result Then
                MsgBox(PrisaviaProject.Error_Code & ": " & PrisaviaProject.Error_Message & vbNewLine _
                       & "Source: " & PrisaviaProject.Error_Source, MsgBoxStyle.Critical, "Failed to retrieve graphical data ")
                Return False
            End If


            ' True means analyse, printCS, result extraction and graphics all completed. A
            ' decompression error shown inside Set_FireFibre_Data does not change this result.
            Return True

        Catch ex As Exception
            ' Any exception from the input helpers, the engine calls or GetData lands here, and
            ' the project keeps whatever state the steps before the exception produced.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets the data.
    ''' </summary>
    Private Sub GetData()
        ' Reads the engine's ufs_ result fields into four SciStage objects, each holding
        ' SciCriteria in a fixed display order, then replaces the project's whole stage list with
        ' them. Each criterion takes its value unchanged from one field, except the construction
        ' deflection chosen below.
        LogManager.WriteToLog("------------------------------------")
        LogManager.WriteToLog("OutPut properties")
        ' The construction stage holds the five deck checks, plus two stress criteria for BS5950
        ' projects.
        Dim st As New SciStage
        st.Name = "Construction stage"

        Dim deckBending As Single = PrisaviaProject.ufs_aa
        Dim crt1 As New SciCriteria("Deck bending resistance check", deckBending)
        Dim deckShear As Single = PrisaviaProject.ufs_bb
        Dim crt2 As New SciCriteria("Deck vertical shear resistance check", deckShear)
        Dim webCrushing As Single = PrisaviaProject.ufs_cc
        Dim crt3 As New SciCriteria("Deck web crushing resistance check", webCrushing)
        Dim momentShear As Single = PrisaviaProject.ufs_dd
        Dim crt4 As New SciCriteria("Interaction of bending moment and shear", momentShear)
        Dim momentCrushing As Single = PrisaviaProject.ufs_ee
        Dim crt5 As New SciCriteria("Interaction of bending moment and web crushing", momentCrushing)
        st.Criterias.Add(crt1)
        st.Criterias.Add(crt2)
        st.Criterias.Add(crt3)
        st.Criterias.Add(crt4)
        st.Criterias.Add(crt5)

        '---------------------- Engineers sheet items -----------------------
        ' ufs_sls_sigma_hog
        ' ufs_sls_sigma_sag
        '---------------------- Engineers sheet items -----------------------
        If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then

            ' Only BS5950 projects get these two SLS stress criteria, appended after the five deck
            ' checks; they are not written to the log at the end of this method.
            st.Criterias.Add(New SciCriteria("UFS SLS Sigma Hogging", PrisaviaProject.ufs_sls_sigma_hog))
            st.Criterias.Add(New SciCriteria("UFS SLS Sigma Sagging", PrisaviaProject.ufs_sls_sigma_sag))

        End If

        Dim pst As New SciStage
        pst.Name = "Normal stage"

        Dim slabBending As Single = PrisaviaProject.ufs_ff
        Dim crt6 As New SciCriteria("Slab bending resistance check", slabBending)
        Dim shearBond As Single = PrisaviaProject.ufs_gg
        Dim crt7 As New SciCriteria("Shear bond resistance check", shearBond)
        Dim verticalShear As Single = PrisaviaProject.ufs_hh
        Dim crt8 As New SciCriteria("Vertical shear resistance check", verticalShear)
        Dim punchingShear As Single = PrisaviaProject.ufs_pp
        Dim crt9 As New SciCriteria("Punching shear check", punchingShear)
        pst.Criterias.Add(crt6)
        pst.Criterias.Add(crt7)
        pst.Criterias.Add(crt8)
        pst.Criterias.Add(crt9)

        Dim sst As New SciStage
        sst.Name = "Serviceability stage"

        Dim constructionDeflection As Single = PrisaviaProject.ufs_ii
        ' For Eurocode and AS/NZS the construction deflection is the larger of ufs_ii and ufs_i2,
        ' e.g. 0.62 and 0.71 give 0.71; other codes use ufs_ii alone. The later log line labelled
        ' ufs_ii records this combined value.
        If ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
            constructionDeflection = Math.Max(PrisaviaProject.ufs_ii, PrisaviaProject.ufs_i2)
        End If
        
        Dim crt10 As New SciCriteria("Deck deflection during construction:", constructionDeflection)
        Dim totalDeflection As Single = PrisaviaProject.ufs_kk
        Dim crt11 As New SciCriteria("Total deflection check", totalDeflection)
        Dim naturalFrequency As Single = PrisaviaProject.ufs_ll
        Dim crt12 As New SciCriteria("Natural frequency check", naturalFrequency)
        Dim imposedDeflection As Single = PrisaviaProject.ufs_jj
        Dim crt13 As New SciCriteria("Imposed load deflection check", imposedDeflection)
        sst.Criterias.Add(crt10)
        sst.Criterias.Add(crt11)
        sst.Criterias.Add(crt12)
        sst.Criterias.Add(crt13)

        Dim fst As New SciStage
        fst.Name = "Fire stage"
        Dim fireDesign As Single = PrisaviaProject.ufs_mm
        Dim crt14 As New SciCriteria("Fire design", fireDesign)
        fst.Criterias.Add(crt14)

        ' Clearing first means the list holds exactly these four stages, in this order, after
        ' every call, whatever a previous run left in it.
        ProjectManager.Project.Stages.stageList.Clear()
        ProjectManager.Project.Stages.stageList.Add(st)
        ProjectManager.Project.Stages.stageList.Add(pst)
        ProjectManager.Project.Stages.stageList.Add(sst)
        ProjectManager.Project.Stages.stageList.Add(fst)

        ' Logging uses the locals captured above, so the logged numbers match what went into the
        ' stages; ufs_hh is logged before ufs_gg, although the stage lists shear bond first.
        LogManager.WriteToLog(" ufs_aa", deckBending)
        LogManager.WriteToLog(" ufs_bb", deckShear)
        LogManager.WriteToLog(" ufs_cc", webCrushing)
        LogManager.WriteToLog(" ufs_dd", momentShear)
        LogManager.WriteToLog(" ufs_ee", momentCrushing)
        LogManager.WriteToLog(" ufs_ff", slabBending)
        LogManager.WriteToLog(" ufs_hh", verticalShear)
        LogManager.WriteToLog(" ufs_gg", shearBond)
        LogManager.WriteToLog(" ufs_pp", punchingShear)
        LogManager.WriteToLog(" ufs_ii", constructionDeflection)
        LogManager.WriteToLog(" ufs_jj", imposedDeflection)

        LogManager.WriteToLog(" ufs_kk", totalDeflection)
        LogManager.WriteToLog(" ufs_ll", naturalFrequency)
        LogManager.WriteToLog(" ufs_mm", fireDesign)

    End Sub

    ''' <summary>
    ''' Sets the data.
    ''' </summary>
    Private Sub SetData()
        ' Fills the engine's inputs in a fixed order. The modular ratio comes first because
        ' Set_GUI_Data copies Concrete.Slab_alpha into the engine. Then come the GUI values, the
        ' profile and code-specific strengths, fibre fire rows, loads, and fire table rows.
        ' Set_FireFibre_Data reads slab_reinfType, slab_type, slab_h, fire_prd and deck_tn back
        ' from the engine, so it must follow Set_GUI_Data and Set_Inteface_Component.
        LogManager.WriteToLog("Inputs Properties")

        '---------------------- Automatic calculation of Modular Ratio ------------------
        If ProjectManager.Project.ComdeckStructure.Concrete.Auto_modular_ratio AndAlso ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" Then
            ' The class string is read two characters at a time from index 1, e.g. "C30/37" gives
            ' 30. Text that is too short, or not numeric at those two places, throws, and Analyze
            ' reports it and returns False.
            Dim cc As Double = Double.Parse(ProjectManager.Project.ComdeckStructure.Concrete.Slab_Class.Substring(1, 2))
            Dim Ectm As Double
            If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = PrisaviaProject_Cover__Slab_Type.SLAB_NORMAL Then
                ' With cc = 30, ((30 + 8) / 10)^0.3 = 3.8^0.3 ≈ 1.4926, so Ectm ≈ 22000 × 1.4926 ≈
                ' 32,837.
                Ectm = 22000 * (((cc + 8) / 10) ^ 0.3)
            Else
                ' For a slab type other than SLAB_NORMAL the same value is scaled by (Slab_rhoD /
                ' 2200)^2; e.g. Slab_rhoD 1800 gives a factor of about 0.669 and Ectm ≈ 21,981.
                Ectm = 22000 * (((cc + 8) / 10) ^ 0.3) * ((ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoD / 2200) ^ 2)
            End If

            ' The steel modulus is a fixed 210000 in the same units as Ectm.
            Dim Es = 210000
            Dim na As Single
            ' Slab_alpha is twice Es / Ectm. For example, Ectm 32,837 gives na ≈ 6.395 and
            ' Slab_alpha ≈ 12.79, and Ectm 21,981 gives na ≈ 9.55 and Slab_alpha ≈ 19.11.
            na = CSng(Es / Ectm)
            ' The value is written into the project as well as the engine, so it stays with the
            ' project and is what Set_GUI_Data later sends again; Analyze's readback through
            ' UpdateSlabAlpha may then replace it with the engine's own value.
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha = 2 * na
            PrisaviaProject.slab_alpha = ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha

            ' Cases are referring to PRISAVIAManager.SetData(), therefore Slab_alpha is updated in PrisaviaProject.slab_alpha

        ElseIf ProjectManager.Project.ComdeckStructure.Concrete.Auto_modular_ratio AndAlso ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" Then


        ElseIf ProjectManager.Project.ComdeckStructure.Concrete.Auto_modular_ratio AndAlso ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
            'Code referring to SetData() at Line 12(PRISAVIA.cpp):
            '22. Auto_modular_ratio BS     :   C         : Computed with Ecm = 6600+4400(fcu/46), Ecm/3
            PrisaviaProject.curVersion = 99
        End If
        '--------------------------------------------------------------------------------

        LogManager.WriteToLog("curVersion", PrisaviaProject.curVersion)

        ' With the automatic ratio under AS/NZS 2327 nothing is computed above, so the engine gets
        ' the Slab_alpha already stored in the project when this call copies it.
        Set_GUI_Data()

        ' Starts by sending the profile, which supplies the deck_py and deck_tn values that this
        ' call and Set_FireFibre_Data compare against.
        Set_Inteface_Component()

        ' Runs only after the reinforcement type, slab type, slab depth and fire period are
        ' already in the engine, because it reads them from there.
        Set_FireFibre_Data()

        ' Loads are added one row at a time to this run's fresh engine object.
        Set_GUI_Loads_Data()

        ' Fire table rows come from the application defaults, not from the project.
        Set_Fire_Data()

        ' The engine flag is turned on for the listed clients, one of them written as a cast of
        ' the number 3; for any other client it keeps the fresh object's value. Because Or is used
        ' rather than OrElse, all four comparisons are evaluated, which has no side effect here.
        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.Galvotro Or ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.ZENRIFEN Or ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.Lordara Or ComSlabRes.MelneNiaResourcesManager.Client = CType(3, ComSlabRes.SciMelneNiaUIClient) Then
            PrisaviaProject.UseDutchVericalShearModel = True
        End If

    End Sub

    ''' <summary>
    ''' Sets the inteface component.
    ''' </summary>
    Private Sub Set_Inteface_Component()
        ' Profile values go first so that deck_py is present for the comparison at the end of this
        ' method. The code-specific strength follows: BS5950 sends slab_fcu and the fire bond
        ' limit, while Eurocode and AS/NZS send slab_fck and the default partial factors.
        Set_Profile_Data()

        ' The code is read here from Job_Props.curProject_iCode, while Set_GUI_Data branches on
        ' CurrentDesignCode.Name; these are two separate sources.
        If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
            Dim slab_fcu As Single
            If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.Zenvofen Then

                ' Zenvofen reads the two characters at index 4 of the class. Other clients
                ' strip leading and trailing 'C' characters and parse the rest, so only a
                ' plain number after the C parses. A class string that is too short or not
                ' numeric throws.
                slab_fcu = Single.Parse(ProjectManager.Project.ComdeckStructure.Concrete.Slab_Class.Substring(4, 2))


            Else
                slab_fcu = Single.Parse(ProjectManager.Project.ComdeckStructure.Concrete.Slab_Class.Trim("C"c))


            End If
            PrisaviaProject.slab_fcu = slab_fcu
            LogManager.WriteToLog("slab_fcu", PrisaviaProject.slab_fcu)


            ' Only the BS5950 path sets Fbond_Lim; Eurocode and AS/NZS leave the engine's initial
            ' value.
            Set_Fbond_Lim()

        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" Then


            ' Uses the same two-character read as the modular ratio step, e.g. "C25/30" gives 25.
            Dim slab_fck As Single = Single.Parse(ProjectManager.Project.ComdeckStructure.Concrete.Slab_Class.Substring(1, 2))
            PrisaviaProject.slab_fck = slab_fck
            LogManager.WriteToLog("slab_fck", PrisaviaProject.slab_fck)
            ' The partial factors are taken from DefaultEurocodeCodeData rather than from the
            ' project's own data.
            PrisaviaProject.Europsf_gamma_M0 = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_M0
            LogManager.WriteToLog(" Europsf_gamma_M0", PrisaviaProject.Europsf_gamma_M0)
            PrisaviaProject.Europsf_gamma_M1 = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_M1
            LogManager.WriteToLog(" Europsf_gamma_M1", PrisaviaProject.Europsf_gamma_M1)
            PrisaviaProject.Europsf_gamma_C = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_C
            LogManager.WriteToLog(" Europsf_gamma_C", PrisaviaProject.Europsf_gamma_C)
            PrisaviaProject.Europsf_gamma_S = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_S
            LogManager.WriteToLog(" Europsf_gamma_S", PrisaviaProject.Europsf_gamma_S)
            PrisaviaProject.Europsf_gamma_VS = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_VS
            LogManager.WriteToLog(" Europsf_gamma_VS", PrisaviaProject.Europsf_gamma_VS)
            PrisaviaProject.Europsf_xi = ProjectManager.DefaultEurocodeCodeData.Xi
            LogManager.WriteToLog(" Europsf_xi", PrisaviaProject.Europsf_xi)
            '-----------------------------------------------------------------------------------------
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" Then

            Dim slab_fck As Single = Single.Parse(ProjectManager.Project.ComdeckStructure.Concrete.Slab_Class.Substring(1, 2))
            PrisaviaProject.slab_fck = slab_fck
            LogManager.WriteToLog("slab_fck", PrisaviaProject.slab_fck)
            ' For AS/NZS the Eurocode-named fields carry that code's defaults. Set_GUI_Data has
            ' already written M0, C and S from the same source, so these writes repeat them and
            ' add M1, VS and xi.
            PrisaviaProject.Europsf_gamma_M0 = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_M0
            LogManager.WriteToLog(" Europsf_gamma_M0", PrisaviaProject.Europsf_gamma_M0)
            PrisaviaProject.Europsf_gamma_M1 = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_M1
            LogManager.WriteToLog(" Europsf_gamma_M1", PrisaviaProject.Europsf_gamma_M1)
            PrisaviaProject.Europsf_gamma_C = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_C
            LogManager.WriteToLog(" Europsf_gamma_C", PrisaviaProject.Europsf_gamma_C)
            PrisaviaProject.Europsf_gamma_S = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_S
            LogManager.WriteToLog(" Europsf_gamma_S", PrisaviaProject.Europsf_gamma_S)
            PrisaviaProject.Europsf_gamma_VS = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_VS
            LogManager.WriteToLog(" Europsf_gamma_VS", PrisaviaProject.Europsf_gamma_VS)
            PrisaviaProject.Europsf_xi = ProjectManager.DefaultASNZSCodeData.Xi
            LogManager.WriteToLog(" Europsf_xi", PrisaviaProject.Europsf_xi)

        End If

        ' Remove the letters from the string
        PrisaviaProject.deck_pyR = Single.Parse(Regex.Replace(ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Py, "[a-zA-Z]", ""))
        ' deck_pyR was parsed from Deck_Py with only ASCII letters removed, e.g. "S350" gives
        ' 350; a result with no digits throws. For Zenvofen it is replaced by the profile's
        ' deck_py, which keeps its earlier value if reading the profile failed.
        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.Zenvofen And PrisaviaProject.deck_pyR <> PrisaviaProject.deck_py Then

            'For Zenvofen always set deck_pyR to deck_py
            PrisaviaProject.deck_pyR = PrisaviaProject.deck_py

        End If
        LogManager.WriteToLog("deck_pyR", PrisaviaProject.deck_pyR)
    End Sub

    ''' <summary>
    ''' Sets the GUI data.
    ''' </summary>
    Private Sub Set_GUI_Data()

        ' Copies project values one to one into engine fields, each followed by a log line; the
        ' few steps that transform or choose a value are noted where they occur. The code and
        ' locale are sent as the Value of the current selections.
        PrisaviaProject.curProject_icode = ProjectManager.CurrentDesignCode.Value
        LogManager.WriteToLog("curProject_icode", PrisaviaProject.curProject_icode)

        PrisaviaProject.iLocale = ProjectManager.CurrentLocal.Value
        LogManager.WriteToLog("iLocale", PrisaviaProject.iLocale)

        LogManager.WriteToLog("Bar properties")
        PrisaviaProject.bar_dia = ProjectManager.Project.ComdeckStructure.Bar.Bar_dia
        LogManager.WriteToLog(" bar_dia", PrisaviaProject.bar_dia)
        PrisaviaProject.bar_py = ProjectManager.Project.ComdeckStructure.Bar.Bar_py
        LogManager.WriteToLog(" bar_py", PrisaviaProject.bar_py)
        PrisaviaProject.bar_yr = ProjectManager.Project.ComdeckStructure.Bar.Bar_yr
        LogManager.WriteToLog(" bar_yr", PrisaviaProject.bar_yr)

        LogManager.WriteToLog("Mesh Properties")
        PrisaviaProject.slab_reinfType = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType
        LogManager.WriteToLog(" slab_reinfType", PrisaviaProject.slab_reinfType)
        PrisaviaProject.mesh_cover = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover
        LogManager.WriteToLog(" mesh_cover", PrisaviaProject.mesh_cover)
        PrisaviaProject.mesh_layer = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_layer
        LogManager.WriteToLog(" mesh_layer", PrisaviaProject.mesh_layer)
        ' For mesh reinforcement the engine gets Mesh_type; other reinforcement types send
        ' "A142". IIf evaluates both branches
        ' either way.
        PrisaviaProject.mesh_type = IIf(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType = ComdeckCover__SlabReinFType.SLAB_REINF_MESH, ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type, "A142")
        LogManager.WriteToLog(" mesh_type", PrisaviaProject.mesh_type)
        ' fibre_dosage is sent for every reinforcement type and is not logged; the same
        ' Fiber_novomesh value also names the resource file read in Set_FireFibre_Data.
        PrisaviaProject.fibre_dosage = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Fiber_novomesh
        PrisaviaProject.mesh_py = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_py
        LogManager.WriteToLog(" mesh_py", PrisaviaProject.mesh_py)

        LogManager.WriteToLog("Span Properties")
        PrisaviaProject.spanType = ProjectManager.Project.ComdeckStructure.Span.SpanType
        LogManager.WriteToLog(" spanType", PrisaviaProject.spanType)
        ' MelneNia 225 always gets slab_continuity 0, ignoring the chosen concrete span type.
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
            PrisaviaProject.slab_continuity = 0
        Else
            PrisaviaProject.slab_continuity = ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType
        End If

        LogManager.WriteToLog(" span_continuity", PrisaviaProject.slab_continuity)

        PrisaviaProject.span1 = ProjectManager.Project.ComdeckStructure.Span.Span1
        LogManager.WriteToLog(" span1", PrisaviaProject.span1)
        PrisaviaProject.span2 = ProjectManager.Project.ComdeckStructure.Span.Span2
        LogManager.WriteToLog(" span2", PrisaviaProject.span2)

        ' ConType is sent only for MelneNia 210 and 225. Other decks leave the engine's initial
        ' value.
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" Or ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
            PrisaviaProject.conType = ProjectManager.Project.ComdeckStructure.Span.ConType
            LogManager.WriteToLog(" ConType", PrisaviaProject.conType)
        End If

        PrisaviaProject.supwidth = ProjectManager.Project.ComdeckStructure.Span.SupWidth
        LogManager.WriteToLog(" supwidth", PrisaviaProject.supwidth)
        PrisaviaProject.deck_Prop = ProjectManager.Project.ComdeckStructure.Span.Deck_Prop
        LogManager.WriteToLog(" deck_Prop", PrisaviaProject.deck_Prop)
        PrisaviaProject.propWidth = ProjectManager.Project.ComdeckStructure.Span.PropWidth
        LogManager.WriteToLog(" propWidth", PrisaviaProject.propWidth)

        LogManager.WriteToLog("Studs Properties")
        PrisaviaProject.stud_dia = ProjectManager.Project.ComdeckStructure.Studs.Stud_dia
        LogManager.WriteToLog(" stud_dia", PrisaviaProject.stud_dia)
        PrisaviaProject.stud_no = ProjectManager.Project.ComdeckStructure.Studs.Stud_no
        LogManager.WriteToLog(" stud_no", PrisaviaProject.stud_no)
        ' Only text equal to "Yes" turns studs on; any other text sends False.
        If ProjectManager.Project.ComdeckStructure.Studs.Stud_use = "Yes" Then
            PrisaviaProject.stud_use = True
        Else

            PrisaviaProject.stud_use = False
        End If
        LogManager.WriteToLog(" stud_use", PrisaviaProject.stud_use)

        LogManager.WriteToLog("Slab Properties")
        ' Runs after the modular ratio step in SetData, so for Eurocode with the automatic ratio
        ' this sends the value just computed.
        PrisaviaProject.slab_alpha = ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha
        LogManager.WriteToLog(" slab_alpha", PrisaviaProject.slab_alpha)

        PrisaviaProject.slab_class = ProjectManager.Project.ComdeckStructure.Concrete.Slab_Class
        LogManager.WriteToLog(" slab_class", PrisaviaProject.slab_class)
        PrisaviaProject.slab_h = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h
        LogManager.WriteToLog(" slab_h", PrisaviaProject.slab_h)
        PrisaviaProject.slab_type = ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type
        LogManager.WriteToLog(" slab_type", PrisaviaProject.slab_type)
        PrisaviaProject.slab_rhoW = ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoW
        LogManager.WriteToLog(" slab_rhoW", PrisaviaProject.slab_rhoW)
        PrisaviaProject.slab_rhoD = ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoD
        LogManager.WriteToLog(" slab_rhoD", PrisaviaProject.slab_rhoD)

        LogManager.WriteToLog("Deflection Properties")
        PrisaviaProject.lLoad_cdL = ProjectManager.Project.Design.DeflictionLimit.ILoad_Cdl
        LogManager.WriteToLog(" lLoad_cdL", PrisaviaProject.lLoad_cdL)
        PrisaviaProject.lLoad_cdLA = ProjectManager.Project.Design.DeflictionLimit.ILoad_CdlA
        LogManager.WriteToLog(" lLoad_cdLA", PrisaviaProject.lLoad_cdLA)
        PrisaviaProject.lLoad_cdLnP = ProjectManager.Project.Design.DeflictionLimit.ILoad_Cdlnp
        LogManager.WriteToLog(" lLoad_cdLnP", PrisaviaProject.lLoad_cdLnP)
        PrisaviaProject.lLoad_cdLAnP = ProjectManager.Project.Design.DeflictionLimit.ILoad_CdlAnp
        LogManager.WriteToLog(" lLoad_cdLAnP", PrisaviaProject.lLoad_cdLAnP)
        PrisaviaProject.lLoad_idL = ProjectManager.Project.Design.DeflictionLimit.Iload_Idl
        LogManager.WriteToLog(" lLoad_idL", PrisaviaProject.lLoad_idL)
        PrisaviaProject.lLoad_idLA = ProjectManager.Project.Design.DeflictionLimit.ILoad_IdlA
        LogManager.WriteToLog(" lLoad_idLA", PrisaviaProject.lLoad_idLA)
        PrisaviaProject.lLoad_tdL = ProjectManager.Project.Design.DeflictionLimit.ILoad_Tdl
        LogManager.WriteToLog(" lLoad_tdL", PrisaviaProject.lLoad_tdL)
        PrisaviaProject.lLoad_tdLA = ProjectManager.Project.Design.DeflictionLimit.ILoad_TdlA
        LogManager.WriteToLog(" lLoad_tdLA", PrisaviaProject.lLoad_tdLA)

        LogManager.WriteToLog("Fire design properties")

        ' The same Fire_Meth value goes to fire_EuroMeth for Eurocode and AS/NZS, and to fire_Meth
        ' otherwise; the field not chosen keeps the engine's initial value.
        If ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
            PrisaviaProject.fire_EuroMeth = ProjectManager.Project.Design.FireDes.Fire_Meth
            LogManager.WriteToLog(" fire_EuroMeth", PrisaviaProject.fire_EuroMeth)
        Else
            PrisaviaProject.fire_Meth = ProjectManager.Project.Design.FireDes.Fire_Meth
            LogManager.WriteToLog(" fire_Meth", PrisaviaProject.fire_Meth)
        End If

        PrisaviaProject.fire_prd = ProjectManager.Project.Design.FireDes.Fire_Prd
        LogManager.WriteToLog(" fire_prd", PrisaviaProject.fire_prd)
        ' Fire_Pro is divided by 100, e.g. 40 is sent as 0.4.
        PrisaviaProject.fire_Pro = ProjectManager.Project.Design.FireDes.Fire_Pro / 100
        LogManager.WriteToLog(" fire_Pro", PrisaviaProject.fire_Pro)
        ' A fixed 350 is sent whatever the profile or code.
        PrisaviaProject.deck_pyFireMax = 350.0F
        LogManager.WriteToLog(" deck_pyFireMax", PrisaviaProject.deck_pyFireMax)
        PrisaviaProject.deck_LongShearMeth = ProjectManager.Project.Design.FireDes.LongShear_Meth
        LogManager.WriteToLog(" LongShear_Meth", PrisaviaProject.deck_LongShearMeth)

        LogManager.WriteToLog("Partial Load properties")
        PrisaviaProject.lLoad_NFL = ProjectManager.Project.Design.PartialLoads.ILoad_NFL
        LogManager.WriteToLog(" lLoad_NFL", PrisaviaProject.lLoad_NFL)

        ' BS5950 assigns Psf_Fire, Psf_Dead and Psf_Live directly and parses Psf_SDead. Eurocode
        ' and AS/NZS parse Psf_Dead and Psf_Live as text into gamma G and Q. Single.Parse uses the
        ' current culture's number format and throws on text it cannot read. Any other code name
        ' sends no load factors.
        If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            PrisaviaProject.psf_FIRE = ProjectManager.Project.Design.PartialLoads.Psf_Fire
            LogManager.WriteToLog(" psf_FIRE", PrisaviaProject.psf_FIRE)
            PrisaviaProject.psf_dead = ProjectManager.Project.Design.PartialLoads.Psf_Dead
            LogManager.WriteToLog(" psf_dead", PrisaviaProject.psf_dead)
            PrisaviaProject.psf_live = ProjectManager.Project.Design.PartialLoads.Psf_Live
            LogManager.WriteToLog(" psf_live", PrisaviaProject.psf_live)
            PrisaviaProject.psf_sdead = Single.Parse(ProjectManager.Project.Design.PartialLoads.Psf_SDead)
            LogManager.WriteToLog(" psf_sdead", PrisaviaProject.psf_sdead)

        ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
            PrisaviaProject.Europsf_gamma_G = Single.Parse(ProjectManager.Project.Design.PartialLoads.Psf_Dead)
            LogManager.WriteToLog(" Europsf_gamma_G", PrisaviaProject.Europsf_gamma_G)
            PrisaviaProject.Europsf_gamma_Q = Single.Parse(ProjectManager.Project.Design.PartialLoads.Psf_Live)
            LogManager.WriteToLog(" Europsf_gamma_Q", PrisaviaProject.Europsf_gamma_Q)
        ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then

            PrisaviaProject.Europsf_gamma_G = Single.Parse(ProjectManager.Project.Design.PartialLoads.Psf_Dead)
            LogManager.WriteToLog(" Europsf_gamma_G", PrisaviaProject.Europsf_gamma_G)
            PrisaviaProject.Europsf_gamma_Q = Single.Parse(ProjectManager.Project.Design.PartialLoads.Psf_Live)
            LogManager.WriteToLog(" Europsf_gamma_Q", PrisaviaProject.Europsf_gamma_Q)
            ' AS/NZS also gets its resistance factors, including the phi values, from the default
            ' code data rather than from the project.
            PrisaviaProject.Europsf_gamma_M0 = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_M0
            LogManager.WriteToLog(" Europsf_gamma_M0", PrisaviaProject.Europsf_gamma_M0)
            PrisaviaProject.Europsf_gamma_C = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_C
            LogManager.WriteToLog(" Europsf_gamma_C", PrisaviaProject.Europsf_gamma_C)
            PrisaviaProject.Europsf_gamma_S = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_S
            LogManager.WriteToLog(" Europsf_gamma_S", PrisaviaProject.Europsf_gamma_S)
            PrisaviaProject.ANZsf_phi_cs = ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs
            LogManager.WriteToLog(" ANZsf_phi_cs", PrisaviaProject.ANZsf_phi_cs)
            PrisaviaProject.ANZsf_phi_v = ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_v
            LogManager.WriteToLog(" ANZsf_phi_v", PrisaviaProject.ANZsf_phi_v)
            PrisaviaProject.ANZsf_phi_sr = ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_sr
            LogManager.WriteToLog(" ANZsf_phi_sr", PrisaviaProject.ANZsf_phi_sr)
            PrisaviaProject.ANZsf_phi_ls = ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_ls
            LogManager.WriteToLog(" ANZsf_phi_ls", PrisaviaProject.ANZsf_phi_ls)

        End If

        LogManager.WriteToLog("UDL Load properties")
        PrisaviaProject.lLoad_ilo = ProjectManager.Project.Loading.UDL.ILoad_Ilo
        LogManager.WriteToLog(" lLoad_ilo", PrisaviaProject.lLoad_ilo)
        PrisaviaProject.lLoad_sfi = ProjectManager.Project.Loading.UDL.ILoad_Sfi
        LogManager.WriteToLog(" lLoad_sfi", PrisaviaProject.lLoad_sfi)
        PrisaviaProject.lLoad_ilp = ProjectManager.Project.Loading.UDL.ILoad_Ilp
        LogManager.WriteToLog(" lLoad_ilp", PrisaviaProject.lLoad_ilp)
        PrisaviaProject.lLoad_scs = ProjectManager.Project.Loading.UDL.ILoad_Scs
        LogManager.WriteToLog(" lLoad_scs", PrisaviaProject.lLoad_scs)
        PrisaviaProject.slab_RhoS = ProjectManager.Project.Loading.UDL.Slab_RhoS
        LogManager.WriteToLog(" Slab_RhoS", PrisaviaProject.slab_RhoS)
        PrisaviaProject.slab_hs = ProjectManager.Project.Loading.UDL.Slab_hs
        LogManager.WriteToLog(" slab_hs", PrisaviaProject.slab_hs)

        ' The combination factors are sent only for Eurocode and AS/NZS; under BS5950 the engine
        ' keeps its initial psi values.
        If ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
            LogManager.WriteToLog("Psi properties")
            PrisaviaProject.Europsf_psi0 = ProjectManager.Project.Design.PSI.Europsf_psi0
            LogManager.WriteToLog(" Europsf_psi0", PrisaviaProject.Europsf_psi0)
            PrisaviaProject.Europsf_psi1 = ProjectManager.Project.Design.PSI.Europsf_psi1
            LogManager.WriteToLog(" Europsf_psi1", PrisaviaProject.Europsf_psi1)
            PrisaviaProject.Europsf_psi2 = ProjectManager.Project.Design.PSI.Europsf_psi2
            LogManager.WriteToLog(" Europsf_psi2", PrisaviaProject.Europsf_psi2)
        End If

    End Sub

    ''' <summary>
    ''' Sets the GUI loads data.
    ''' </summary>
    Private Sub Set_GUI_Loads_Data()

        ' Sends each parallel, perpendicular and point load in collection order, and an empty
        ' collection adds nothing of that kind. The parallel and point calls pass a fixed 99000 as
        ' their last argument; the perpendicular call has no such argument.
        LogManager.WriteToLog("Loading Properties")
        LogManager.WriteToLog("     Parallel Loading")
        LogManager.WriteToLog("       Parallel_dead,  Parallel_live,  Parallel_b0,  Parallel_tf,  Parallel_loadStart,  Parallel_loadEnd")

        For Each pl As ParallelLoad In ProjectManager.Project.Loading.ParallelLoads
            PrisaviaProject.addParallelLoad(pl.Parallel_dead, pl.Parallel_live, pl.Parallel_b0, pl.Parallel_tf, pl.Parallel_loadStart, pl.Parallel_loadEnd, 99000.0F)
            LogManager.WriteToLog("     " & pl.Parallel_dead.ToString & ",  " & pl.Parallel_live.ToString & ",  " & pl.Parallel_b0.ToString & ",  " & pl.Parallel_tf.ToString & ",  " & pl.Parallel_loadStart.ToString & ",   " & pl.Parallel_loadEnd.ToString)
        Next

        LogManager.WriteToLog("     Perpendicular Loading")
        LogManager.WriteToLog("       Perpendicular_dead, Perpendicular_live,  Perpendicular_b0,  Perpendicular_tf,  Perpendicular_x")

        For Each pl As PerpendicularLoad In ProjectManager.Project.Loading.PerpendicularLoads()
            PrisaviaProject.addPerpendicularLoad(pl.Perpendicular_dead, pl.Perpendicular_live, pl.Perpendicular_b0, pl.Perpendicular_tf, pl.Perpendicular_x)
            LogManager.WriteToLog("     " & pl.Perpendicular_dead.ToString & ", " & pl.Perpendicular_live.ToString & ", " & pl.Perpendicular_b0.ToString & ", " & pl.Perpendicular_tf.ToString & ", " & pl.Perpendicular_x.ToString)

        Next

        LogManager.WriteToLog("     Point Loading")
        LogManager.WriteToLog("       Point_dead, Point_live,  Point_b0, Point_tf,  Perpendicular_location,Point_length ")

        For Each pl As PointLoading In ProjectManager.Project.Loading.PointLoads
            PrisaviaProject.addPointLoad(pl.Point_dead, pl.Point_live, pl.Point_b0, pl.Point_tf, pl.Point_location, pl.Point_length, 99000.0F)
            LogManager.WriteToLog("     " & pl.Point_dead.ToString & ", " & pl.Point_live.ToString & ", " & pl.Point_b0.ToString & ", " & pl.Point_tf.ToString & ",  " & pl.Point_location.ToString & ",  " & pl.Point_length.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Sets the profile data.
    ''' </summary>
    Private Sub Set_Profile_Data()
        ' Without a current profile no deck geometry or capacity values are sent, and the deck_pyR
        ' check in Set_Inteface_Component then compares against the engine's initial deck_py.
        If ProjectManager.CurrentProfile IsNot Nothing Then


            LogManager.WriteToLog("Profile properties")
            ' Each field has its own Try, so a field that a profile type lacks or cannot convert
            ' is skipped, keeps the engine's initial value, and does not stop the fields after it.
            Try
                PrisaviaProject.deck_h = ProjectManager.CurrentProfile.deck_h
                LogManager.WriteToLog(" deck_h", PrisaviaProject.deck_h)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_wtr = ProjectManager.CurrentProfile.deck_wtr
                LogManager.WriteToLog(" deck_wtr", PrisaviaProject.deck_wtr)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_wt = ProjectManager.CurrentProfile.deck_wt
                LogManager.WriteToLog(" deck_wt", PrisaviaProject.deck_wt)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_wcr = ProjectManager.CurrentProfile.deck_wcr
                LogManager.WriteToLog(" deck_wcr", PrisaviaProject.deck_wcr)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_Ix = ProjectManager.CurrentProfile.deck_Ix
                LogManager.WriteToLog(" deck_Ix", PrisaviaProject.deck_Ix)
            Catch ex As Exception

            End Try


            Try
                PrisaviaProject.deck_Mr = ProjectManager.CurrentProfile.deck_Mr
                LogManager.WriteToLog(" deck_Mr", PrisaviaProject.deck_Mr)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_MrN = ProjectManager.CurrentProfile.deck_MrN
                LogManager.WriteToLog(" deck_MrN", PrisaviaProject.deck_MrN)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_MrP = ProjectManager.CurrentProfile.deck_MrP
                LogManager.WriteToLog(" deck_MrP", PrisaviaProject.deck_MrP)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_t = ProjectManager.CurrentProfile.deck_t
                LogManager.WriteToLog(" deck_t", PrisaviaProject.deck_t)
            Catch ex As Exception

            End Try


            Try
                ' typeofdeck is sent before it is parsed. If it parses as 0, the bearing width is
                ' set to a fixed 50; any other number, or text that does not parse, leaves
                ' deck_bearingW unset.
                PrisaviaProject.typeofdeck = ProjectManager.CurrentProfile.typeofdeck
                LogManager.WriteToLog(" typeofdeck", PrisaviaProject.typeofdeck)
                '---------------- Added typeofdeck modification----------------------

                If Integer.Parse(ProjectManager.CurrentProfile.typeofdeck) = 0 Then


                    PrisaviaProject.deck_bearingW = 50.0F
                    LogManager.WriteToLog(" deck_bearingW", PrisaviaProject.deck_bearingW)
                End If
                '--------------------------------------------------------------------
            Catch ex As Exception

            End Try


            Try
                PrisaviaProject.deck_yp = ProjectManager.CurrentProfile.deck_yp
                LogManager.WriteToLog(" deck_yp", PrisaviaProject.deck_yp)
            Catch ex As Exception

            End Try

            Try
                PrisaviaProject.deck_Kr = ProjectManager.CurrentProfile.deck_Kr
                LogManager.WriteToLog(" deck_Kr", PrisaviaProject.deck_Kr)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_ap = ProjectManager.CurrentProfile.deck_ap
                LogManager.WriteToLog(" deck_ap", PrisaviaProject.deck_ap)
            Catch ex As Exception

            End Try

            Try
                ' The cast to EcProfile is tried under every code; a profile of another type
                ' throws InvalidCastException, which is swallowed, leaving deck_ape unset.
                PrisaviaProject.deck_ape = CType(ProjectManager.CurrentProfile, EcProfile).deck_Ape
                LogManager.WriteToLog(" deck_ape", PrisaviaProject.deck_ape)
            Catch ex As Exception

            End Try

            Try
                ' pdlim is the one field with a fallback: if reading it fails, 0 is sent and
                ' logged instead of keeping the engine's value.
                PrisaviaProject.pdlim = ProjectManager.CurrentProfile.pdlim
                LogManager.WriteToLog(" pdlim", PrisaviaProject.pdlim)
            Catch ex As Exception
                PrisaviaProject.pdlim = 0.0F
                LogManager.WriteToLog(" pdlim", PrisaviaProject.pdlim)
            End Try

            Try
                PrisaviaProject.deck_Pw = ProjectManager.CurrentProfile.deck_Pw
                LogManager.WriteToLog(" deck_Pw", PrisaviaProject.deck_Pw)
            Catch ex As Exception
            End Try
            Try
                PrisaviaProject.WCC = ProjectManager.CurrentProfile.deck_WCC
                LogManager.WriteToLog(" deck_WCC", PrisaviaProject.WCC)
            Catch ex As Exception
            End Try
            Try
                PrisaviaProject.deck_st = ProjectManager.CurrentProfile.deck_st
                LogManager.WriteToLog(" deck_st", PrisaviaProject.deck_st)
            Catch ex As Exception
            End Try
            Try
                PrisaviaProject.deck_volume = ProjectManager.CurrentProfile.deck_volume
                LogManager.WriteToLog(" deck_volume", PrisaviaProject.deck_volume)
            Catch ex As Exception
            End Try

            ' BS5950 profiles are cast to BSProfile and all others to EcProfile, so each branch
            ' reads only from the matching profile type; a mismatch skips those fields without
            ' notice.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then

                Try
                    PrisaviaProject.fire_prdmax = CType(ProjectManager.CurrentProfile, BSProfile).fire_prdmax
                    LogManager.WriteToLog(" fire_prdmax", PrisaviaProject.fire_prdmax)
                Catch ex As Exception

                End Try
                Try
                    PrisaviaProject.Run_ModifyMRCurve = CType(ProjectManager.CurrentProfile, BSProfile).Run_ModifyMRCurve
                    LogManager.WriteToLog(" Run_ModifyMRCurve", PrisaviaProject.Run_ModifyMRCurve)
                Catch ex As Exception

                End Try
                Try
                    PrisaviaProject.deck_FibreDataRefYield = Single.Parse(CType(ProjectManager.CurrentProfile, BSProfile).deck_FibreDataRefYield)
                    LogManager.WriteToLog(" deck_FibreDataRefYield", PrisaviaProject.deck_FibreDataRefYield)
                Catch ex As Exception

                End Try
            Else
                Try
                    PrisaviaProject.deck_tauuRD = CType(ProjectManager.CurrentProfile, EcProfile).deck_TauuRd
                    LogManager.WriteToLog(" deck_TauuRd", PrisaviaProject.deck_tauuRD)
                Catch ex As Exception

                End Try
                Try
                    PrisaviaProject.deck_MfRd = CType(ProjectManager.CurrentProfile, EcProfile).deck_MfRd
                    LogManager.WriteToLog(" deck_MfRd", PrisaviaProject.deck_MfRd)
                Catch ex As Exception

                End Try
                Try
                    PrisaviaProject.deck_MplRd = CType(ProjectManager.CurrentProfile, EcProfile).deck_MplRd
                    LogManager.WriteToLog(" deck_MplRd", PrisaviaProject.deck_MplRd)
                Catch ex As Exception

                End Try
                Try
                    PrisaviaProject.deck_PNA = CType(ProjectManager.CurrentProfile, EcProfile).deck_PNA
                    LogManager.WriteToLog(" deck_PNA", PrisaviaProject.deck_PNA)
                Catch ex As Exception

                End Try
                Try
                    PrisaviaProject.deck_intRadius = CType(ProjectManager.CurrentProfile, EcProfile).deck_intRadius
                    LogManager.WriteToLog(" deck_intRadius", PrisaviaProject.deck_intRadius)
                Catch ex As Exception

                End Try

            End If

            ' deck_py is read here, and Set_Inteface_Component compares it with deck_pyR once this
            ' method returns.
            Try
                PrisaviaProject.deck_py = ProjectManager.CurrentProfile.deck_py
                LogManager.WriteToLog(" deck_py", PrisaviaProject.deck_py)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_tn = ProjectManager.CurrentProfile.deck_tn
                LogManager.WriteToLog(" deck_tn", PrisaviaProject.deck_tn)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.Ixh = ProjectManager.CurrentProfile.deck_Ixh
                LogManager.WriteToLog(" deck_Ixh ", PrisaviaProject.Ixh)
            Catch ex As Exception

            End Try

            Try
                PrisaviaProject.iem_flag = ProjectManager.CurrentProfile.iem_flag
                LogManager.WriteToLog(" iem_flag", PrisaviaProject.iem_flag)
            Catch ex As Exception

                ' The direct assignment above is tried first. If that conversion throws, the text
                ' is compared case-insensitively with "on" and "off", and any other text leaves
                ' the flag unset. An exception inside this fallback is not caught here and reaches
                ' Analyze's handler.
                If ProjectManager.CurrentProfile.iem_flag.ToLower() = "on" Then
                    PrisaviaProject.iem_flag = True
                    LogManager.WriteToLog(" iem_flag", PrisaviaProject.iem_flag)
                ElseIf ProjectManager.CurrentProfile.iem_flag.ToLower() = "off" Then
                    PrisaviaProject.iem_flag = False
                    LogManager.WriteToLog(" iem_flag", PrisaviaProject.iem_flag)

                End If

            End Try

            Try
                PrisaviaProject.deck_EIhog_k = ProjectManager.CurrentProfile.EIhog_k
                LogManager.WriteToLog(" deck_EIhog_k", PrisaviaProject.deck_EIhog_k)
            Catch ex As Exception

            End Try
            Try
                PrisaviaProject.deck_EIhog_m = ProjectManager.CurrentProfile.EIhog_m
                LogManager.WriteToLog(" deck_EIhog_m", PrisaviaProject.deck_EIhog_m)
            Catch ex As Exception

            End Try

            Try
                PrisaviaProject.Vdove = ProjectManager.CurrentProfile.Vdove
                LogManager.WriteToLog(" Vdove", PrisaviaProject.Vdove)

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sets the fire fibre data.
    ''' </summary>
    Private Sub Set_FireFibre_Data()
        ' Loads the fibre fire table matching the current deck, dosage, concrete type, slab depth,
        ' fire period and deck thickness from a gzip resource, and passes its rows to the engine.
        ' The text holds blocks, each a seven-field header followed by five-field data rows; the
        ' first loop finds the matching header and the second reads rows until the next header.
        LogManager.WriteToLog("Fire fiber Properties")

        ' Only slab_reinfType 0, as set in Set_GUI_Data, loads fibre data; any other type returns
        ' before a resource is opened.
        If (PrisaviaProject.slab_reinfType <> 0) Then

            Return
        End If

        Dim deck_name As String = ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName
        ' MelneNia 51 and 51+ both read the MelneNia 51 file. deck_name is also the value that
        ' header lines are compared against.
        If deck_name = "MelneNia 51+" Then deck_name = "MelneNia 51"
        ' Example: deck "MelneNia 60" with Fiber_novomesh 20 looks for "MelneNia 60 (20kg).dat".
        ' The dosage is formatted by ToString, so the resource name must spell it the same
        ' way.
        Dim fiber_filename As String = deck_name + " (" + ProjectManager.Project.ComdeckStructure.MeshOrFiber.Fiber_novomesh.ToString + "kg).dat"

        ' These are declared outside the Try so the Finally block can close whichever streams were
        ' actually created.
        Dim _compressedDataStream As Stream = Nothing
        Dim _compressionStream As MemoryStream = Nothing

        Dim CDS As GZipStream = Nothing
        Dim CDSR() As Byte = Nothing

        Try
            _compressedDataStream = ComSlabRes.MelneNiaResourcesManager.GetResourceStream(fiber_filename, "Fibre Fire Data Files")
            ' A missing resource is not treated as an error: the method returns and the engine
            ' gets no fibre rows.
            If _compressedDataStream Is Nothing Then
                Return
            End If

            ' leaveOpen True keeps the resource stream open for the seek below and means Finally
            ' must close it separately.
            CDS = New GZipStream(_compressedDataStream, CompressionMode.Decompress, True)

            ' VB array bounds are upper indices, so this array has five bytes; only the first four
            ' are filled and converted.
            CDSR = New Byte(4) {}

            ' The last four bytes of a gzip stream hold the uncompressed length modulo 2^32 in
            ' little-endian order, and they size the buffer below. The resource stream must
            ' support seeking for this and for the reset that follows.
            _compressedDataStream.Position = _compressedDataStream.Length - 4


            _compressedDataStream.Read(CDSR, 0, 4)


            ' The position goes back to 0 before the first Read through CDS, so decompression
            ' starts at the gzip header.
            _compressedDataStream.Position = 0
            Dim iOutputSize As Integer = BitConverter.ToInt32(CDSR, 0)
            ' The buffer holds iOutputSize + 101 bytes so that every 100-byte read fits. For a
            ' 1000-byte output, reads fill offsets 0 to 999 in pieces of up to 100 bytes, and the
            ' final read still asks for 100 bytes at offset 1000, which fits and returns 0.
            Dim buffer As Byte() = New Byte(iOutputSize + 100) {}

            Dim Length As Integer = 0
            Dim ActualLength As Integer = 0
            Dim lCount As Integer = 0

            ' Length and ActualLength grow together: Length is the offset for the next read, and
            ' ActualLength is the count copied into the memory stream.
            While True

                lCount = CDS.Read(buffer, Length, 100)
                If lCount = 0 Then

                    Exit While

                End If

                Length += lCount

                ActualLength += lCount
            End While

            _compressionStream = New MemoryStream
            _compressionStream.Write(buffer, 0, ActualLength)
            _compressionStream.Flush()

            Dim sr As New StreamReader(_compressionStream)

            Dim cur_conc As String = ""
            ' slab_type 0 and 1 map to the "NW" and "LW" labels compared against header lines; any
            ' other type leaves the label empty.
            If PrisaviaProject.slab_type = 0 Then
                cur_conc = "NW"
            ElseIf PrisaviaProject.slab_type = 1 Then
                cur_conc = "LW"
            End If
            ' The slab depth is rounded down to a multiple of 10 to match the table, e.g. slab_h
            ' 135 gives 130, and 130 stays 130.
            Dim cur_sthk As Integer = Int(PrisaviaProject.slab_h / 10.0F) * 10.0F
            ' Writing left the memory stream at its end, so the reader's base stream is rewound
            ' before the header search.
            sr.BaseStream.Position = 0
            While (Not sr.EndOfStream)
                Dim line As String = sr.ReadLine()
                Dim value_line() As String = line.Split(",")
                ' Only lines with exactly seven comma-separated fields are treated as headers
                ' here; data rows and other lines are skipped during the search, and deck names
                ' are compared ignoring case.
                If value_line.Length = 7 Then
                    'Take FR into account
                    Dim cur_deck As String = value_line(0)
                    If cur_deck.ToLower = deck_name.ToLower Then

                        ' Header fields are converted implicitly from text; a field that does not
                        ' convert throws, and the catch below reports it.
                        Dim line_Sthk As Integer = value_line(1)
                        Dim line_FR As Integer = value_line(2)
                        Dim line_td As Double = value_line(3)
                        Dim line_conc As String = value_line(4)
                        Dim line_Fdos As Double = value_line(5)
                        Dim line_dgrade As Double = value_line(6)

                        LogManager.WriteToLog(" global data")

                        ' Every header whose deck name matches is written to the shared
                        ' PRISAVIA.modGLB.Fire fields before the full match is tested. When no
                        ' block matches, those fields keep the last such header, and the
                        ' reader ends at end of file, so no fibre rows are added.
                        PRISAVIA.modGLB.Fire.Cur_deck = cur_deck
                        LogManager.WriteToLog(" Cur_deck", cur_deck)
                        PRISAVIA.modGLB.Fire.Cur_Sthk = line_Sthk
                        LogManager.WriteToLog(" Cur_Sthk", line_Sthk)
                        PRISAVIA.modGLB.Fire.Cur_FR = line_FR
                        LogManager.WriteToLog(" Cur_FR", line_FR)
                        PRISAVIA.modGLB.Fire.Cur_td = line_td
                        LogManager.WriteToLog(" Cur_td", line_td)
                        PRISAVIA.modGLB.Fire.Cur_conc = line_conc
                        LogManager.WriteToLog(" Cur_conc", line_conc)
                        PRISAVIA.modGLB.Fire.Cur_Fdos = line_Fdos
                        LogManager.WriteToLog(" Cur_Fdos", line_Fdos)
                        PRISAVIA.modGLB.Fire.Cur_dgrade = line_dgrade
                        LogManager.WriteToLog(" Cur_dgrade", line_dgrade)

                        ' A header matches when its fire period, concrete label and deck thickness
                        ' equal the engine's values and its depth equals cur_sthk, all by exact
                        ' equality. Exit While leaves the reader on the line after that header,
                        ' where its data rows begin.
                        If PRISAVIA.modGLB.Fire.Cur_FR = PrisaviaProject.fire_prd And PRISAVIA.modGLB.Fire.Cur_conc = cur_conc And _
                            PRISAVIA.modGLB.Fire.Cur_td = PrisaviaProject.deck_tn Then
                            If PRISAVIA.modGLB.Fire.Cur_Sthk = cur_sthk Then
                                Exit While

                            End If


                        End If

                    End If
                End If

            End While


            Dim line_counter As Integer = 0

            LogManager.WriteToLog(" Fire fiber data")
            LogManager.WriteToLog("     { Phi, MomRes , Eav,DeckForce, DMom}")

            ' Reads the matched block's rows, passing five parsed numbers from each to the engine.
            ' The next seven-field header or the end of file ends the block, and lines of other
            ' lengths are skipped.
            While (Not sr.EndOfStream)
                line_counter += 1
                Dim line As String = sr.ReadLine()
                Dim value_line() As String = line.Split(",")
                If value_line.Length = 5 Then
                    ' Single.Parse uses the current culture. A row that does not parse throws,
                    ' which stops reading, and the rows added before it stay in the engine.
                    Dim phi As Single = Single.Parse(value_line(0))
                    Dim momres As Single = Single.Parse(value_line(1))
                    Dim eav As Single = Single.Parse(value_line(2))
                    Dim deckforce As Single = Single.Parse(value_line(3))
                    Dim Dmom As Single = Single.Parse(value_line(4))

                    PrisaviaProject.addFireFibreData(phi, momres, eav, deckforce, Dmom)
                    LogManager.WriteToLog("     {" & phi.ToString & ",   " & momres.ToString & ",    " & eav.ToString & ",   " & deckforce.ToString & ", " & Dmom.ToString & "   }")


                ElseIf value_line.Length = 7 Then

                    Exit While

                End If

            End While


        Catch ex As Exception

            ' Errors while reading or parsing the resource are shown here and not rethrown, so
            ' Analyze carries on with whatever fibre rows were already added.
            MessageBox.Show(ex.Message, "An error occured during decompression", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Each stream is closed only if it was created; the resource stream needs its own
            ' Close because the GZipStream was opened with leaveOpen.
            If _compressedDataStream IsNot Nothing Then
                _compressedDataStream.Close()
            End If

            If CDS IsNot Nothing Then
                CDS.Close()
            End If
            If _compressionStream IsNot Nothing Then
                _compressionStream.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Sets the fbond lim.
    ''' </summary>
    Private Sub Set_Fbond_Lim()
        'Get the Fire length set from the user interface
        Dim fireLength As Single = ProjectManager.Project.Design.FireDes.Fire_Prd
        ' This uses Deck_Name, while the fibre file and the other deck checks in this module use
        ' Deck_EqName.
        Dim deckName As String = ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name
        Dim fbond_lim As Single = 0.0F

        ' The bands are up to 60, strictly between 60 and 120, and 120 upwards; e.g. 90 with
        ' MelneNia 60 gives 0.039.
        If fireLength <= 60 Then
            ' Decks other than MelneNia 51, 51+, 60 and 80 return before Fbond_Lim is written,
            ' so the engine keeps its initial value.
            If deckName = "MelneNia 51+" OrElse deckName = "MelneNia 51" Then
                fbond_lim = 0.084F
            ElseIf deckName = "MelneNia 60" Then
                fbond_lim = 0.074F
            ElseIf deckName = "MelneNia 80" Then
                fbond_lim = 0.043F
            Else
                Return
            End If
        ElseIf fireLength > 60 And fireLength < 120 Then
            If deckName = "MelneNia 51+" OrElse deckName = "MelneNia 51" Then
                fbond_lim = 0.03F
            ElseIf deckName = "MelneNia 60" Then
                fbond_lim = 0.039F
            ElseIf deckName = "MelneNia 80" Then
                fbond_lim = 0.023F
            Else
                Return
            End If
        ElseIf fireLength >= 120 Then
            If deckName = "MelneNia 51+" OrElse deckName = "MelneNia 51" Then
                fbond_lim = 0.022F
            ElseIf deckName = "MelneNia 60" Then
                fbond_lim = 0.0001F
            ElseIf deckName = "MelneNia 80" Then
                fbond_lim = 0.0215F
            Else
                Return
            End If
        End If

        PrisaviaProject.Fbond_Lim = fbond_lim
        LogManager.WriteToLog("Fbond_Lim", PrisaviaProject.Fbond_Lim)

    End Sub

    ''' <summary>
    ''' Sets the fire data.
    ''' </summary>
    Private Sub Set_Fire_Data()
        LogManager.WriteToLog("Fire Data")
        ' Each default fire data line must hold at least ten comma-separated numbers. Fewer fields
        ' throw IndexOutOfRangeException, which ends Analyze with a message, and extra fields are
        ' ignored. Rows go to addFireData in list order.
        For Each lst_line As String In ProjectManager.Defaults.GeneralDefault.FireDataList

            Dim sub_class() As String = lst_line.Split(",")
            PrisaviaProject.addFireData(Single.Parse(sub_class(0)), Single.Parse(sub_class(1)), Single.Parse(sub_class(2)), Single.Parse(sub_class(3)), Single.Parse(sub_class(4)), Single.Parse(sub_class(5)) _
                                        , Single.Parse(sub_class(6)), Single.Parse(sub_class(7)), Single.Parse(sub_class(8)), Single.Parse(sub_class(9)))
            ' Each field is parsed a second time only to build the log line, so the logged values
            ' are the same numbers, formatted by ToString.
            LogManager.WriteToLog("     {" & Single.Parse(sub_class(0)).ToString & "," & Single.Parse(sub_class(1)).ToString & "," & Single.Parse(sub_class(2)).ToString & "," & Single.Parse(sub_class(3)).ToString & "," & Single.Parse(sub_class(4)).ToString & "," & Single.Parse(sub_class(5)).ToString _
                                        & "," & Single.Parse(sub_class(6)).ToString & "," & Single.Parse(sub_class(7)).ToString & "," & Single.Parse(sub_class(8)).ToString & "," & Single.Parse(sub_class(9)).ToString & "}")

        Next
    End Sub

#End Region

End Module

#End Region
