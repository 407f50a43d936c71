Imports System.Globalization
Imports System.Xml
Imports BradaTia

''' <summary>
''' The symbol lists of OmniScans and the screening rules saved with them, held as goSymbolListManager.
''' System lists, the criteria library and the fundamental fields live in the US stock symbols
''' database (tables CriteriaLibrary, FundamentalFields and Fundamentals). No list holds a rule yet,
''' so the saved-rule updates find none to change.
''' </summary>
<ComClass(COS_SymbolListMgrClassId, COS_SymbolListMgrInterfaceId, COS_SymbolListMgrEventID)>
Public Class CSymbolListManager

    Private moDBSystemLists As CADOConnection

    Private ReadOnly Property DBSystemLists() As CADOConnection
        Get
            If moDBSystemLists Is Nothing Then
                moDBSystemLists = New CADOConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & goDBCD.GetSymbolsDatabaseName("US", enuSymbolType.enuSymbolTypeStock))
            End If
            Return moDBSystemLists
        End Get
    End Property

    ''' <summary>
    ''' Runs an action statement on the database of the list type; False when it fails.
    ''' </summary>
    Public Function UpdateDBWithListInfo(ByVal sSQL As String, ByVal nListType As enuListType) As Boolean
        Try
            DBSystemLists.ExecuteNonQuery(sSQL)
            Return True
        Catch ex As Exception
            LogException(ex)
            Return False
        End Try
    End Function

    Public Sub UpdateSavedCriteriaRule(ByVal sOldName As String, ByVal oCriteriaRule As CCriteriaRule)
    End Sub

    Public Sub UpdateSavedCriteriaRuleDescription(ByVal sRuleName As String, ByVal sDescription As String)
    End Sub

    Public Sub UpdateSavedCriteriaRuleFormula(ByVal sRuleName As String, ByVal sRuleText As String)
    End Sub

    Public Sub RenameSavedCriteriaRule(ByVal sOldName As String, ByVal sNewName As String)
    End Sub

    ''' <summary>
    ''' The rule a script (CCriteriaRule.Script) describes; a local copy (bLocalCopy) is unnamed.
    ''' </summary>
    Public Function CreateCriteriaRuleFromXML(ByVal oElement As XmlElement, ByVal bLocalCopy As Boolean) As CCriteriaRule
        Dim oCriteriaRule As New CCriteriaRule(oElement.InnerText)
        With oCriteriaRule
            .Name = If(bLocalCopy, "", oElement.GetAttribute("name"))
            .CriteriaRuleType = CType(CInt(oElement.GetAttribute("type")), enuCriteriaRuleType)
            .SymbolCount = CInt(oElement.GetAttribute("count"))
            .Description = oElement.GetAttribute("desc")
            .Symbol = oElement.GetAttribute("symbol")
            .FieldShortName = oElement.GetAttribute("field")
            .FieldDisplayName = oElement.GetAttribute("fieldDisplay")
            .IsUsingPercentage = oElement.GetAttribute("usePercent") = "1"
            If oElement.HasAttribute("upperValue") Then .UpperValue = CDec(oElement.GetAttribute("upperValue"))
            If oElement.HasAttribute("lowerValue") Then .LowerValue = CDec(oElement.GetAttribute("lowerValue"))
            .SQLText = CreateSQLText(oCriteriaRule)
        End With
        Return oCriteriaRule
    End Function

    ''' <summary>
    ''' The filter of a formula rule (its text) or of a range rule with fixed values, such as
    ''' "[PE] >= 5 AND [PE] &lt;= 20 AND [PE] IS NOT NULL".
    ''' </summary>
    Public Function CreateSQLText(ByVal oCriteriaRule As CCriteriaRule) As String
        With oCriteriaRule
            Select Case .CriteriaRuleType
                Case enuCriteriaRuleType.enuFundamentalFormula
                    Return .RuleText
                Case enuCriteriaRuleType.enuFundamentalRangeBoth
                    Return String.Format("[{0}] >= {1} AND [{0}] <= {2} AND [{0}] IS NOT NULL", .FieldShortName, modDBUtils.NumericToUS(.LowerValue), modDBUtils.NumericToUS(.UpperValue))
                Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                    Return String.Format("[{0}] <= {1} AND [{0}] IS NOT NULL", .FieldShortName, modDBUtils.NumericToUS(.UpperValue))
                Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                    Return String.Format("[{0}] >= {1} AND [{0}] IS NOT NULL", .FieldShortName, modDBUtils.NumericToUS(.LowerValue))
                Case Else
                    Return ""
            End Select
        End With
    End Function

    ''' <summary>
    ''' The fundamental fields, each with its sorted values over all symbols.
    ''' </summary>
    Public Function GetFundamentalFields() As List(Of TypeOmniField)
        Dim colFields As New List(Of TypeOmniField)
        Using oReader As Common.DbDataReader = DBSystemLists.GetDataReader("SELECT Abbreviation, Name, Multiplier, [Precision] FROM FundamentalFields ORDER BY Name")
            Do While oReader.Read()
                Dim tField As New TypeOmniField
                tField.sAbbreviation = CStr(oReader("Abbreviation"))
                tField.sName = CStr(oReader("Name"))
                tField.dMultiplier = CDbl(oReader("Multiplier"))
                tField.nPrecision = CInt(oReader("Precision"))
                colFields.Add(tField)
            Loop
        End Using
        For nIndex As Integer = 0 To colFields.Count - 1
            Dim tField As TypeOmniField = colFields(nIndex)
            GetFieldDataPoints(tField.adPointValues, tField.sAbbreviation)
            colFields(nIndex) = tField
        Next
        Return colFields
    End Function

    ''' <summary>
    ''' The field's values over all symbols, sorted; False when the field has none.
    ''' </summary>
    Public Function GetFieldDataPoints(ByRef adblDataPoints() As Double, ByVal sFieldShortName As String) As Boolean
        Dim colPoints As New List(Of Double)
        Dim sField As String = modDBUtils.SafeTableName(sFieldShortName)
        Try
            Using oReader As Common.DbDataReader = DBSystemLists.GetDataReader(String.Format("SELECT [{0}] FROM Fundamentals WHERE [{0}] IS NOT NULL ORDER BY [{0}]", sField))
                Do While oReader.Read()
                    colPoints.Add(Convert.ToDouble(oReader(0), CultureInfo.InvariantCulture))
                Loop
            End Using
        Catch ex As Exception
            LogException(ex)
        End Try
        adblDataPoints = colPoints.ToArray()
        Return colPoints.Count > 0
    End Function

    ''' <summary>
    ''' The value at a percentage position (0 to 100) of sorted data points.
    ''' </summary>
    Public Function GetDataPointValue(ByVal adblDataPoints() As Double, ByVal decPercent As Decimal) As Double
        Dim nIndex As Integer = CInt(Math.Round(Math.Min(Math.Max(decPercent, 0D), 100D) / 100D * (adblDataPoints.Length - 1)))
        Return adblDataPoints(nIndex)
    End Function

End Class
