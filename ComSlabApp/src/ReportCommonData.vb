Option Strict On
Option Explicit On
Public Module ReportCommonData

    Public Const CONTINUOUS As Integer = 2

    ''' <summary>
    ''' Values are set explicitly and not in declaration order, with ground as 0, basement 1 and
    ''' raised 2.
    ''' </summary>
    Public Enum floor_type As Integer
        ftBasement = 1  'Variable for Basement design
        ftGround = 0    'Variable for Ground floor design
        ftRaised = 2    'Variable for Raised floor design
    End Enum

    ' The span condition, numbered as the engine's spanType.
    Public Enum Condition As Integer
        Simply = 1
        Continuous = 2
    End Enum

    Public Enum OutType As Integer
        All
        SummaryOutput
        FullOutput
    End Enum

    Public Enum OutDevice As Integer
        All
        Preview
        Printer
    End Enum

    Public m_OutReportType As OutType
    Public m_OutDevice As OutDevice


End Module
