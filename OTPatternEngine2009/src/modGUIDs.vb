''' <summary>
''' Holds fixed GUID strings, grouped by component: one class identifier and one interface
''' identifier for each component, an extra event identifier in the security group, and a single
''' assembly-wide identifier. Each value is a Friend Const, so only code in this assembly can
''' reference it, and the compiler copies the literal into every place that uses it. Editing a value
''' changes the identifier seen by every user of that constant once rebuilt.
''' </summary>
Friend Module modGUIDs
    
    Friend Const ASSEMBLY_GUID As String = "0CC2F0E2-D7DB-4171-AD5D-EAA6BF2202BA"
    
    Friend Const CActivePatternClassID As String = "2A50B102-7641-4B36-A2D6-8DF3779F1E7E"
    Friend Const CActivePatternInterfaceID As String = "9ABE210E-2BC7-4D69-8BAD-168CF1A0BF4C"
    
    Friend Const CPatternEngineLibClassId As String = "61E5EC71-1D92-430F-B61F-9451F0D09850"
    Friend Const CPatternEngineLibInterfaceId As String = "68649AA5-5792-4025-81F0-01AFCAB9D13D"
    
    Friend Const CPatternManagerClassId As String = "CA4E97C7-6174-4325-80E7-0AA4B3DC965C"
    Friend Const CPatternManagerInterfaceId As String = "38852CA4-8B69-4EE4-93F4-6DFC7195A5C5"
    
    Friend Const CPatternToolClassId As String = "69ECC411-19ED-4D95-A2B0-9DEFA66D2BF6"
    Friend Const CPatternToolInterfaceId As String = "80D5EE13-EB10-49F8-BA53-5B1E53F66273"
    
    Friend Const CPatternInfoClassId As String = "7F2087E0-7247-404A-BD38-779CA4D3A1FC"
    Friend Const CPatternInfoInterfaceId As String = "F7BC1F4A-FE5E-429C-BDAF-5874D773BBD2"
    
    Friend Const CSecurityClassID As String = "B43AC86E-4700-42E0-AF38-20E5BE0B2C37"
    Friend Const CSecurityInterfaceId As String = "BA35F394-35E3-43E9-BC8F-A3961E0D75C4"
    Friend Const CSecurityEventID As String = "41B3E0DF-E66B-4844-B7DB-212E6209C34F"
    
    Friend Const CTestingClassId As String = "415479B7-A1DD-457C-8A9A-3DA4C0572B9F"
    Friend Const CTestingInterfaceID As String = "154AC407-57A9-4EBE-84CF-7A54179F0463"
    
End Module
