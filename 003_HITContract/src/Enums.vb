''' <summary>
''' How the program was started. The callers name some modes under several spellings; those are
''' members with the same value.
''' </summary>
Public Enum EProgramMode
    ''' <summary>Normal local interactive start.</summary>
    Normal = 0
    Standard = Normal
    ''' <summary>Runs on a server; project files carry a User node.</summary>
    Server = 1
    ''' <summary>001: only calculates for the AEC exchange.</summary>
    CalculationOnly = 2
    AECProgram = 3
    AECReviewer = 4
    ''' <summary>Controlled by the member balcony system.</summary>
    MBControlled = 5
    MBControled = MBControlled
    MBControl = MBControlled
    MB = MBControlled
    MemberBalconySystem = MBControlled
    HITMB = MBControlled
    Handplacement = MBControlled
    ModelBuilder = MBControlled
    ModulBuilder = MBControlled
    ''' <summary>002: the only mode that shows the project explorer.</summary>
    FEME = 6
    BatchMode = 7
    valdeVik = 8
    ''' <summary>038: the exchange run that also writes the .hit file.</summary>
    HIT = 9
    MBFX_NORMAL = 10
    MBFX_UPDATE = 11
End Enum

''' <summary>
''' The two insulating (joint) widths, valued in mm. ToString gives "HP"/"SP", the names the
''' element type strings, the catalogue tables and Enum.Parse use.
''' </summary>
Public Enum EInsulatingWidth
    HP = 80
    SP = 120
End Enum

''' <summary>
''' Height offset of a bearing or element. 001 shows None, OU (Top), OD (Bottom) and WALL with
''' these values as image indexes.
''' </summary>
Public Enum HeightOffsetType
    None = 0
    Keine = None
    NoOffset = None
    NoHeightOffset = None
    DontHeightOffset = None
    Standard = None
    Undefined = None
    Center = None
    ''' <summary>Step up from the slab bottom.</summary>
    Top = 1
    OU = Top
    Upwards = Top
    BBASE_UP = Top
    Digit = Top
    ''' <summary>Step down from the slab top.</summary>
    Bottom = 2
    OD = Bottom
    Downwards = Bottom
    BBASE_DOWN = Bottom
    Wall = 3
    WB = Wall
    Custom = 4
    Both = 5
    PositiveAtStart = 6
    BearingAngleAdjustable = 7
    d_typ = 8
    HIT_STORE = 9
    Rectangular = 10
    VersaBar = 11
End Enum

''' <summary>
''' What a print job prints. 042's PrintingItem handles Results, PartsList,
''' TenderSpecification, Fem and FullPrint; the other names are the callers' spellings of these.
''' </summary>
Public Enum EPrintSubject
    Results = 0
    Result = Results
    PV_RESULT = Results
    Analysis = Results
    ViewPort = Results
    Figure2D = Results
    ''' <summary>047's print, preview and image export: the results printout, as 001 prints it.</summary>
    Complete = Results
    PartsList = 1
    Stückliste = PartsList
    TenderSpecification = 2
    Fem = 3
    FullPrint = 4
End Enum

Public Enum ESpecialSortOrder
    None = 0
    Location = 1
    ProductionDuration = 2
    OuterWallElements = 3
End Enum

Public Enum ECuttingElementType
    CuttingElement
    HTcomponent
    infill
    airgap
    Concrete
    Bearing
End Enum

Public Enum ECase3HIT1Preselection
    Undefined
    ISO
    Case4HIT1
End Enum

''' <summary>
''' The fire resistance classes of the older HIT1 selection. 019 compares the position's
''' HIT.Project.FireProtectionType with them, so pMin90 has F90's value.
''' </summary>
Public Enum EFireProtection
    pMin90 = 1
    pMin30 = 2
    pMin60 = 3
    pMin120 = 4
    pMin150 = 5
End Enum
