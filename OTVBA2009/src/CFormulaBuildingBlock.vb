''' <summary>
''' A building block that the formula editor offers: what it inserts and how it is described.
''' </summary>
Public Class CFormulaBuildingBlock

    ''' <summary>
    ''' Holds a Reflection.MemberTypes value, such as Method or Property, for the member the block
    ''' stands for; the constructor stores it exactly as passed.
    ''' </summary>
    Public Category As String
    Public LongName As String
    Public ShortName As String
    Public LongCode As String
    Public ShortCode As String
    Public LongsShorts As Editor.CProperty.enuLongsShorts
    Public Parameters As String
    Public Description As String
    Public IsPlottable As Boolean
    Public ProgID As String
    Public MemberType As Reflection.MemberTypes

    ''' <summary>
    ''' Each argument is copied unchanged into the public field of the matching name, with no
    ''' checks, so a Nothing string stays Nothing and the fields can still be reassigned afterwards.
    ''' </summary>
    Public Sub New(ByVal sCategory As String, ByVal sLongName As String, ByVal sShortName As String, ByVal sLongCode As String, ByVal sShortCode As String, ByVal nLongsShorts As Editor.CProperty.enuLongsShorts, ByVal sParameters As String, ByVal sDescription As String, ByVal bIsPlottable As Boolean, ByVal sProgID As String, ByVal nMemberType As Reflection.MemberTypes)
        Category = sCategory
        LongName = sLongName
        ShortName = sShortName
        LongCode = sLongCode
        ShortCode = sShortCode
        LongsShorts = nLongsShorts
        Parameters = sParameters
        Description = sDescription
        IsPlottable = bIsPlottable
        ProgID = sProgID
        MemberType = nMemberType
    End Sub

End Class
