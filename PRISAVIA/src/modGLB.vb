Partial Public Module modGLB
    ''' <summary>
    ''' The fields of this module exist once per process and are shared by all code. Main sets
    ''' curProject.version at startup.
    ''' </summary>
    Public Structure currentProject
        Public Folder As String
        Public fName As String
        Public version As String              'version of current project
    End Structure
    Public curProject As currentProject

#Region "ssu - subsystem enumeration and data types"
    Public prevSsu_t As Integer  'previous ssu
    Public ssu_t As Integer  'subsystem type
#End Region

#Region "Description Change Tracking"
    Public Structure descriptions
        Dim revSet As Integer    'revision set
        Dim vers As Integer
        Dim revNo As Integer
        Dim Nos As Integer
        Dim lstAuth() As String
        Dim lstDesc() As String
        Dim lstChange() As Boolean
        Dim lstDate() As String
        Dim lstValidation() As String
        Dim lstVerifBy() As String
    End Structure
#End Region


    Public DataSaveD As Boolean
    Public AnFlag As Boolean
    Public InFlag As Boolean

    Public hd1 As lorvaraDBNEW.lorvaraDBSTNew
    Public hd2 As lorvaraDBNEW.lorvaraDBSTNew
    Public hd3 As lorvaraDBNEW.lorvaraDBSTNew


#Region "Variable declaration"


    Public MyAppPath As String
    Public AppPath As String
    Public envfile As String
    ''' <summary>
    ''' The array sizes are upper indices, so rholimit holds 3 x 4 values, xd and mff hold 3 x 4 x
    ''' 3, and rw_pos holds 2.
    ''' </summary>
    Public rholimit(2, 3) As Single
    Public xd(2, 3, 2) As Single
    Public mff(2, 3, 2) As Single
    Public mlimit(2, 3) As Single
    Public rw_pos(1) As Single

#End Region

#Region "Variable definitions"
    ''' <summary>
    ''' This starts as True before any code has run.
    ''' </summary>
    Public InitFlag As Boolean = True
#End Region


    Public lError_Code As Integer
    Public lError_Message As String
    Public lError_Source As String


    ''' <summary>
    ''' This is a structure, so a copy shares its arrays with the original until Initialize gives
    ''' the copy new ones.
    ''' </summary>
    Structure ForcesAndResistances
        Dim xi() As Double               ' member length
        Dim Mi() As Double             ' Moment induced
        Dim Vi() As Double            ' Shear induced
        Dim EAi As Double       ' Axial load
        Dim defii() As Double   'Induced deflection
        Dim defAi() As Double
        Dim defDi() As Double

        ''' <summary>
        ''' Each array gets upper bound nPoints, that is nPoints + 1 entries, so nPoints must be set
        ''' first. The With blocks clear the shared rslt_intermediate, not this instance, so any
        ''' call resets those values for every user. EAi is left as it was.
        ''' </summary>
        Public Sub Initialize()
            'Redim
            ReDim xi(nPoints)
            ReDim Mi(nPoints)
            ReDim Vi(nPoints)
            ReDim defii(nPoints)
            ReDim defAi(nPoints)
            ReDim defDi(nPoints)

            'initialize local structures
            With rslt_intermediate.EC_NS_slab_Longitudinal_shear
                .P_pbRd = 0.0
            End With
            With rslt_intermediate.EC_NS_slab_Punch_shear
                .nu_Rdc = 0.0
                .nu_Rdmax = 0.0
                .ShearA_conc = 0.0
                .ShearA_control = 0.0
            End With
            With rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section
                .bw = 0.0
                .C_Rdc = 0.0
                .dp_mm = 0.0
                .k = 0.0
                .nu_min = 0.0
                .rho_l = 0.0
            End With
        End Sub
    End Structure

#Region "Get Number of Columns Required for Fire Data"
    'Fire Data Sequence

    Structure FireData
        Dim Rotation() As Single
        Dim Moment() As Single
        Dim eavv() As Single
        Dim curv() As Single
        Dim Force() As Single
        Dim ADefl() As Single
        Dim mom() As Single
        Dim Adj_mom() As Single

        Dim xi() As Single             ' member length
        Dim Ri() As Single              ' reaction
        Dim Mi() As Single             ' Moment induced
        Dim di() As Single            'deflection
        Dim FBond() As Single         'PCI Cracking Bond Force
        ''' <summary>
        ''' FireDataCount, FireCalcPoints and FireCalcRPoints must be set before this is called.
        ''' Adj_mom always has room up to index 50, even when FireDataCount is smaller.
        ''' </summary>
        Public Sub initialize()
            'Define Fire Data
            ReDim Rotation(FireDataCount)
            ReDim Moment(FireDataCount)
            ReDim eavv(FireDataCount)
            ReDim curv(FireDataCount)
            ReDim Force(FireDataCount)

            ReDim ADefl(FireDataCount)
            ReDim mom(FireDataCount)
            ReDim Adj_mom(Math.Max(FireDataCount, 50))
            ReDim xi(FireCalcPoints)
            ReDim Ri(FireCalcRPoints)
            ReDim Mi(FireCalcPoints)
            ReDim di(FireCalcPoints)      'deflection
            ReDim FBond(FireDataCount)
        End Sub
    End Structure
#End Region

#Region "Load ALL and ALR data"

    Structure loadings
        Dim ALR(,) As Single
        Dim ALRc() As String
        Dim ALRflg() As Boolean
        Dim all(,) As Single
        Dim ALLc() As String
        Dim ALLflg() As Boolean
        Dim ALRt() As String
        Dim ALLt() As String

        ''' <summary>
        ''' Indices run from 0 to 20 and from 0 to 15, giving 21 rows of 16 values, with one label
        ''' and one flag per row.
        ''' </summary>
        Public Sub Initialize()
            ReDim ALR(20, 15)
            ReDim ALRc(20)
            ReDim ALRflg(20)
            ReDim all(20, 15)
            ReDim ALLc(20)
            ReDim ALLflg(20)
            ReDim ALRt(20)
            ReDim ALLt(20)

        End Sub
    End Structure


#End Region

#Region "Load Dictionary "
    Public Structure extn             'file name extensions
        Dim bmplt As String
        Dim chk As String
        Dim csc As String
        Dim exc As String
        Dim prisavia As String
        Dim inf As String
        Dim lds As String
        Dim log As String
        Dim mhs As String
        Dim msh As String
        Dim net As String
        Dim pfr As String
        Dim rma As String
        Dim smc As String
        Dim sof As String
        Dim spl As String
        Dim xml As String
        Dim trc As String
    End Structure

#End Region

    Public iStarting As Boolean          'flag to indicate if starting program

#Region "Variable dimension"

    ''' <summary>
    ''' Main sets this to nPoints - 1.
    ''' </summary>
    Public nDiv As Integer
#End Region

#Region "Envelope files - External"

#End Region

    ''' <summary>
    ''' Defln and Ln take indices 0 to 50, and the 800-sized arrays take 0 to 800. A larger index
    ''' throws.
    ''' </summary>
    Public Defln(50) As Single
    Public DMom(800) As Single
    'Env Data files
    Public Ln(50) As Single

    ' design moments and forces for section and node checks
    Public Mod_DForce(800) As Single
    Public Mod_DMom(800) As Single
    Public Mod_Mom(800) As Single

    Public Structure FileStructure
        Public HDR As Boolean
        ''' <summary>
        ''' VBFixedString only acts in the runtime file functions such as FilePut and FileGet, where
        ''' it pads or cuts the string to this length. Field order and these lengths fix the record
        ''' layout.
        ''' </summary>
        <VBFixedString(120)> Public unused As String
        <VBFixedString(24)> Public comment As String 'Project comment
        Public num As Integer
        Public beta As Single
        Public dataTyp As Integer            ' 1 for beam, 2 for plits, 3 for combine element,
        'other not yet assigned
        Public nel As Integer                'No of segments
    End Structure
    Public fh As FileStructure

    Public LA(800) As Single
    Public strix As String = String.Empty

    ' The program data files have extensions that are stored as strings
    Public Structure ProgExt
        Dim cpd As String       'combined pin connected element file
        Dim cpu As String       'combined element file
        Dim crd As String       'buckling frame file extension
        Dim csc As String       'cross section
        Dim del As String       'results file extension for finite element analysis
        Dim dyn As String       'extension for dynamic loading data
        Dim efc As String       'extension for carbon/fire analysis 
        Dim lds As String       'static loading file extension
        Dim log As String       'log file extension
        Dim md As String        'member design data file
        Dim mhs As String       'member header data file
        Dim net As String       'network data file
        Dim plt As String       'plate element file
        Dim sel As String       'selection file extension
        Dim sof As String       'section forces for member design
        Dim spl As String       'spring data file extension
        Dim spx As String       'spring data file extension
    End Structure

    Public pext As ProgExt      ' declared in glb module


#Region "Access of member data constants by data type"
#End Region

#Region "durations of loads"
    Public iStageFP As Integer
    Public iStageW As Integer
    Public iStageS As Integer
    Public iStageE As Integer
    Public iStageTL As Integer
#End Region

#Region "variables declared Public so that dynamic allocation of array can be made"
    Public mel As Integer
#End Region

#Region "Dynamic Memory"

#End Region


#Region "Envelope files - External"
#End Region

#Region "Global variables Equivalents for Rebar Data"
#End Region


#Region "lorvara310 Concrete user specified data type constants are placed in this area"

#End Region

#Region "lds floor load declarations"

#End Region
#Region "File data types"

    Public gammaNet As Double        'global multiplication for capacity factor
    Public curFileIndx As Integer
    ' The program data files have extensions that are stored as strings
    Public Structure FlInfo
        '1999.09.27 added network file
        Public bmplt As Integer 'integer value of bmplt file type
        Public chk As Integer 'integer value of chk file type
        Public csc As Integer 'integer value of csc file type
        Public exc As Integer 'integer value of exd file type
        Public prisavia As Integer 'integer value of prisavia file type
        Public inf As Integer 'integer value of inf file type
        Public lds As Integer 'integer value of lds file type
        Public lmd As Integer 'integer value of lmd file type
        Public log As Integer 'integer value of log file type
        Public net As Integer 'integer value of network file type
        Public pfr As Integer 'integer value of pfr file type
        Public prop As Integer 'Integer value of property file types
        Public rma As Integer 'integer value of rma file type
        Public smc As Integer 'integer value of smc file type
        Public sof As Integer 'integer value of sof file type
        Public spl As Integer 'integer value of spl file type
        Public xml As Integer 'integer value of xml file type
        Public trc As Integer 'integer value of trc file type

        Public ext() As String 'match extension with index
        Public ndx() As Integer 'match index with extension
        Public fName As String
        Public fpath As String
    End Structure


#End Region

#Region "names of files used to restore data if save is inactive from checkpoint"
    Public Scam_Activity_key() As String
#End Region

#Region " variables "

#End Region

#Region "Element results descriptions"

#End Region
#Region "Concrete Tab data"
#End Region

#Region "Member Design Variables"
    Public Model_key_data_mat() As Single  ' key model data material strengths(distributed among various forces)
#End Region

#Region "memory pointer for loading  data"
#End Region
#Region "Design for Truss variables"

    Public truss_NRd_Cev() As Single

#End Region

#Region "Load Combinations for modelling"

#End Region
#Region "loading"

#End Region

#Region "Definition of summary data structures"
#End Region

#Region "Earthquake Criteria"

#End Region

#Region "project summary data"
    'global project data
    Structure type_lorvara_gpr_data
        Dim end_time As String  ' ending time of operation
        Dim Joq As String            ' Job quote random number, if zero no job # to be printed
        Dim ProjectName As String 'Name of project
        Dim ProjectB As String    ' Project Building Area
        Dim ProjectC As String    ' Project Detail
        Dim ProjectD As String    'Project Date
        Dim Projectdate As String    'Analysis date
        Dim Designer As String   'Designer name etc
        Dim user As String
        Dim limit_state_id As Integer
        Dim limit_state_desc As String
        Dim CheckedBy As String
        Dim AppdbyDate As String
        Dim FileProj As String 'File name of project

    End Structure
    Public lorvara_gpr_data As type_lorvara_gpr_data


#End Region

#Region "Definition of local data structures"


#End Region

#Region "other program constants"
#End Region

    'Truss variable
    Public truss1 As Single
    Public truss_definit2 As Single

#Region "Architect package common types"
#End Region

#Region "Architect package lds file types"
#End Region

#Region "Analysis type flags"

#End Region

#Region "Actions taken with all loads"

#End Region

#Region "Extensions for all files in project"


#End Region

#Region "Actions taken with ALL LOADS ONLY "

#End Region

#Region "Actions taken with ALL LOADS and ALL RESULTS"

#End Region

#Region "Actions for time history only"

#End Region

#Region "Actions for single result only"

#End Region


#Region "Subsystem codes""    "
#End Region
End Module
