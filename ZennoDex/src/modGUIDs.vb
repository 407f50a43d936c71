''' <summary>
''' Holds string constants in hyphenated GUID form: one for the assembly, then a class ID and an
''' interface ID for each pattern class. Friend scope limits them to this assembly. Because they are
''' Const, each one can be used in attribute arguments, which accept only constant expressions.
''' </summary>
Module modGUIDs
      
    ''' <summary>
    ''' Every value here keeps the braceless 8-4-4-4-12 hexadecimal layout, so Guid.Parse accepts
    ''' it. New entries should keep that layout.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "ECDC7933-CEF9-4CA7-A380-DBED80ACAC5D"
    
    ''' <summary>
    ''' Each pattern class gets a class ID and an interface ID, and the two values in every pair
    ''' differ.
    ''' </summary>
    Friend Const CPatternsLibClassId As String = "D3B1DF31-C9A2-465D-A765-7C1042815F4E"
    Friend Const CPatternsLibInterfaceId As String = "07214407-652F-4C62-851E-EA5838E8436F"
    
    Friend Const CPatternCandleClassId As String = "85F66D8C-B911-461C-A6B8-A68027A8B7D5"
    Friend Const CPatternCandleInterfaceId As String = "32FC68A1-A8B6-4B02-B891-645E5BE1AFF4"
    
    Friend Const CPatternFibonacciClassId As String = "BA5A8054-4FE7-48EF-82D2-772CE096E254"
    Friend Const CPatternFibonacciInterfaceId As String = "2712A4B0-4DE4-4F36-8EE4-8588C1F04CEC"
    
    Friend Const CPatternGapClassId As String = "EE80AC6E-5212-44C8-888B-34B620C50EDE"
    Friend Const CPatternGapInterfaceId As String = "522583BD-91DC-43D3-A1F8-8F19F7FAA76E"
    
    Friend Const CPatternSaucerClassId As String = "E6052627-74BE-4643-9B85-EF923BA5AC80"
    Friend Const CPatternSaucerInterfaceId As String = "C3C9554D-5F24-4114-8A6E-A7255DB6B751"
    
    Friend Const CPatternVolumeClassId As String = "5036566A-A61B-41F9-9AE8-CCB7AC01BFFE"
    Friend Const CPatternVolumeInterfaceId As String = "03823F90-5ADC-4294-8713-BCE14017A9B0"
    
    Friend Const CPatternTrendlinesClassId As String = "7C3DED46-7197-48A8-BA98-1A0B95BF222E"
    Friend Const CPatternTrendlinesInterfaceId As String = "01D9E52E-F821-4AC6-9551-F4D4D2DB1967"
    
    Friend Const CPatternConsolidationsClassId As String = "70293CEB-E188-4A91-AE06-21FBB2446539"
    Friend Const CPatternConsolidationsInterfaceId As String = "D8C51D72-7462-445B-BAA7-B06C7237CA61"
    
    Friend Const CPatternSupportResistanceClassId As String = "703676B2-9E6D-4ABB-B566-D4C8F23AE008"
    Friend Const CPatternSupportResistanceInterfaceId As String = "BD07BD67-3D6C-4D2B-BF6F-3F6D9D4DBE77"
    
End Module
