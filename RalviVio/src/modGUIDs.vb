''' <summary>
''' These are constant strings, so they can be passed as attribute arguments such as a COM Guid
''' attribute. Changing any value gives that type a new COM identity, and clients registered against
''' the old value no longer match it.
''' </summary>
Friend Module modGUIDs

#Region "******** GUIDs - UNIQUELY IDENTIFY AN OBJECT [already registered in registry on creation as of VB6 SP3] ********"
    '************************************************************************************************************
    '* NOTES
    '************************************************************************************************************
    'The ASSEMBLY_GUID is used to identify the multi-file EXE dll to Visual Basic
    '
    'All other GUIDs GUARANTEE a unique interface - SO, whenever any method in the interface is changed, the
    'interface GUID MUST change too. To do this, hit Ctrl+G, type GUID, and move the cursor to the interface
    'whose member code you just changed and hit <ENTER> - this generates a new interface GUID and places it
    'in modGUIDs.bas

    'Use the same technique to re-code the EVENT_INTERFACE GUIDs (_Events) if you change their members.
    'NO GUID is ever to be identical to any other

    'BE SURE to embed your compatibility GUIDs into the VB program EXE itself
    ' - if you don't, every time you recompile, vb will generate entirely NEW GUIDs for all
    ' of your public classes and COM will FAIL to connect to your other modules
    ' - e.g. if you are building an add-in for OTDataStoreAPI2000, OTExecutionLib,
    ' you MUST use the original, embedded compatibility GUIDs each time you recompile for COM
    ' to find your class in the Reporting Engine's design time, etc...

    'Also, be sure to set version compatibility to Project Compatibility. ALWAYS doublecheck
    'that there are no ASSEMBLY CONFLICTS between your components (not one code type in two places),
    'otherwise, you WILL have unpredictable behavior resulting from casting type conversion errors in COM.

    ' The build sequence(s) and compatibility modes for converting
    ' the Trade*OT engine library from VB6 to .NET for COM support are as follows:
    '
    '   ASSEMBLY_GUID                   =   SYMBOLIC COM GUID for replacement of ReportingEngine.Dll
    '   CSecurityClassId                =   SYMBOLIC COM GUID for CSecurity (.Net Componentized Core Base Class)
    '   CSecurityInterfaceId            =   SYMBOLIC COM GUID for CSecurity interface
    '   CSecurityEventID                =   SYMBOLIC COM GUID for CSecurity Event Interface
    '   CEquityClassId                  =   SYMBOLIC COM GUID for CEquity (.Net Componentized Core Base Class)
    '   CEquityInterfaceId              =   SYMBOLIC COM GUID for CEquity interface
    '   CPerformanceDetail              =   SYMBOLIC COM GUID for CPerformanceDetail (.Net Componentized Core Base Class)
    '   CPerformanceDetailInterfaceId   =   SYMBOLIC COM GUID for CPerformanceDetail interface
    '   CPerformanceSummary             =   SYMBOLIC COM GUID for CPerformanceSummary (.Net Componentized Core Base Class)
    '   CPerformanceSummaryInterfaceId  =   SYMBOLIC COM GUID for CPerformanceSummary interface
    '   CPortfolioClassId               =   SYMBOLIC COM GUID for CPortfolio (.Net Componentized Core Base Class)
    '   CPortfolioInterfaceId           =   SYMBOLIC COM GUID for CPortfolio interface
    '   COrdersClassId                  =   SYMBOLIC COM GUID for COrders (.Net Componentized Core Base Class)
    '   COrdersInterfaceId              =   SYMBOLIC COM GUID for COrders interface
    '   COrdersEventId                  =   SYMBOLIC COM GUID for COrders Event Interface
    '   CVotelineClassId                =   SYMBOLIC COM GUID for CVoteline (.Net Componentized Core Base Class)
    '   CVotelineInterfaceId            =   SYMBOLIC COM GUID for CVoteline interface
    '   CReportingEngineLibClassId      =   SYMBOLIC COM GUID for CReportingEngineLib (.Net Componentized Core Base Class)
    '   CReportingEngineLibInterfaceId  =   SYMBOLIC COM GUID for CReportingEngineLib interface


#End Region
    '   BUILD SEQ/COMPATIBILITY MODE BLOCK
    Friend Const ASSEMBLY_GUID As String = "8199DB61-3E1A-4E2F-80CB-A9DF14C64FDF"

    ''' <summary>
    ''' Each COM type here has a class ID and an interface ID. Types with an event interface carry a
    ''' third event ID, as CSecurity does.
    ''' </summary>
    Friend Const CSecurityClassId As String = "98D88D49-4CEC-429F-97A9-9B128D8EB63A"

    Friend Const CSecurityInterfaceId As String = "106CED69-2C59-4CF0-B603-6B6D3CA925E9"

    Friend Const CSecurityEventID As String = "C98B12A7-D5F7-412D-90B9-D5C456272917"

    ''' <summary>
    ''' CEquity has no event ID in this module, unlike CSecurity, COrders and CReportingEngineLib.
    ''' </summary>
    Friend Const CEquityClassId As String = "93C36C18-AFE4-453A-9353-914C8906C76F"

    Friend Const CEquityInterfaceId As String = "C9267F65-F8FA-4DC4-91AD-A71C0FC846F9"

    ''' <summary>
    ''' The ClassId suffix on this name differs from the label in the table above. Code refers to
    ''' the constant name as written here.
    ''' </summary>
    Friend Const CPerformanceDetailClassId As String = "92724419-8216-4A75-A3DB-212B29BD473A"

    Friend Const CPerformanceDetailInterfaceId As String = "AFFC4738-2815-403B-BF42-091AA02959D0"

    Friend Const CPerformanceSummaryClassId As String = "A2CAE5C6-CDA6-4F98-8A91-B39C7C91C7BA"

    Friend Const CPerformanceSummaryInterfaceId As String = "1E734E27-1683-4410-B87F-868AB7608010"

    Friend Const CPortfolioClassId As String = "B49DFBCC-EAEC-4757-A732-C396855C0A5E"

    Friend Const CPortfolioInterfaceId As String = "7B9DB669-76E2-45E6-A949-7CD41BEF34FC"

    ''' <summary>
    ''' VB identifiers ignore case, so the ID and Id spellings across these names do not affect
    ''' references to them.
    ''' </summary>
    Friend Const COrdersClassID As String = "092CE639-2A87-48D6-815D-C853A469BC88"

    Friend Const COrdersInterfaceID As String = "F04162B0-9980-4F9C-944F-E519E82F7595"

    Friend Const COrdersEventID As String = "247247BD-99B8-4920-85D2-518F4E7FF023"

    Friend Const CVotelineClassId As String = "EAE22FD3-7CF4-43AE-83A4-54BC44D95F88"

    Friend Const CVotelineInterfaceId As String = "35B0B3C8-7BEC-4C91-AD0E-160E6E0EE982"

    ''' <summary>
    ''' CReportingEngineLib carries all three IDs: class, interface and event.
    ''' </summary>
    Friend Const CReportingEngineLibClassId As String = "831B8ED8-655C-41E7-B52A-7F39B2B17B49"

    Friend Const CReportingEngineLibInterfaceId As String = "91315356-4A7D-4124-B6C1-B681814AC320"

    Friend Const CReportingEngineLibEventID As String = "A74BAB59-AC49-4DAF-9560-4CA18A03711F"

    ''' <summary>
    ''' The ctlCmbPC set has a fourth value beside its class, interface and event IDs. All four must
    ''' stay distinct from every other value in this module.
    ''' </summary>
    Friend Const ctlCmbPC_GUID As String = "463BF204-0627-49B2-9D8A-A2AF2B46ED7F"

    Friend Const ctlCmbPCClassId As String = "923D8D5F-045C-446A-81C9-6CA58E208207"

    Friend Const ctlCmbPCInterfaceId As String = "C8DEB49D-89F4-4C15-AF59-68B73F8588DB"

    Friend Const ctlCmbPCEventID As String = "6FE0FC10-AE91-4ED3-B053-6D704B154805"


End Module
