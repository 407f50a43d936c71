' Holds one criteria rule as a set of COM-visible properties: a name, rule text, stored SQL text,
' a field with upper and lower bounds, a rule type and permission flags. Reading SQLText either
' returns the stored text or, for a non-technical rule using percentages, builds a range
' expression on the fly from field data points obtained through the shared goSymbolListManager.
' CopyTo transfers the state to another instance, and Script serializes it to a single XML element
' whose attributes depend on the rule type. Every property getter and both public methods wrap
' their work in the same Try block, which logs exceptions through LogError.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports ObroVia.modOTError

<ComClass("23A069FA-AED2-4F65-BBE1-AECED8BF9C38", "9E192F4D-D80B-4E65-BCEB-D2E96DB247A2", "30746D84-E5DC-4302-BC5C-B80153E24219")> Partial Public Class CCriteriaRule
	'local variable(s) to hold property value(s)
	Private msName As String 'local copy
	Private msRuleText As String 'local copy
	Private msSQLText As String 'local copy
	Private msFieldShortName As String 'local copy
	Private msFieldDisplayName As String 'local copy
	Private msDescription As String 'local copy
	Private msSymbol As String
	''' <summary>
	''' Bounds of a range rule. When IsUsingPercentage is False, the stored SQL text is used instead
	''' of these bounds. When it is True, each bound is passed to GetDataPointValue together with
	''' the field's data points to obtain the number placed in the SQL text.
	''' </summary>
	Private mdecUpperValue As Decimal 'local copy
	Private mdecLowerValue As Decimal 'local copy
	Private mnSymbolCount As Integer 'local copy
	''' <summary>
	''' Chooses which bounds CreateDynamicSQLText uses and which attributes Script writes, and
	''' drives IsTechnicalRule, IsFundamentalRule and IsBlankRule.
	''' </summary>
	Private mnCriteriaType As enuCriteriaRuleType
	''' <summary>
	''' Kept and copied alongside mnCriteriaType, but no logic in this class reads it.
	''' </summary>
	Private mnCriteriaTypeTemp As enuCriteriaRuleType
	'local variable to hold property values
	Private mbIsDeletable As Boolean
	Private mbIsEditable As Boolean
	Private mbIsViewable As Boolean
	Private mbIsClonable As Boolean
	''' <summary>
	''' When True on a non-technical rule, SQLText ignores msSQLText and is rebuilt on every read.
	''' </summary>
	Private mbIsUsingPercentage As Boolean
	
	Public Property Name() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				Name = msName
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				' The catch runs only when FilterNativeException returns True; otherwise the
				' exception propagates to the caller. After logging, the getter returns the
				' default value of its type, which is Nothing for a String.
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			' Setters store the value as given with no checks, so Nothing or an empty string is
			' accepted.
			msName = Value
		End Set
	End Property
	
	Public ReadOnly Property IsNamed() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' Precondition: a name must have been set, since Length is read directly from the
				' value Name returns. The result is True only for a name of at least one
				' character.
				IsNamed = Name.Length > 0
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public Property RuleText() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				RuleText = msRuleText
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			msRuleText = Value
		End Set
	End Property
	
	Public Property SQLText() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' The stored text is bypassed only when both conditions hold, so a technical rule
				' returns msSQLText even with the percentage flag set. Because the dynamic text is
				' recomputed on each read, it reflects the current bounds and the data points
				' available at that moment.
				If Not IsTechnicalRule AndAlso IsUsingPercentage Then
					SQLText = CreateDynamicSQLText()
				Else
					SQLText = msSQLText
				End If
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			' Stored as given. The getter returns it only while the percentage branch above does
			' not apply.
			msSQLText = Value
		End Set
	End Property
	
	Public ReadOnly Property RuleDisplayText() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' Only CR+LF pairs are replaced. For example, "a" & vbCrLf & "b" becomes "a b",
				' while a lone LF or CR is left in place.
				RuleDisplayText = msRuleText.Replace(vbCrLf, " ")
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public Property Symbol() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				Symbol = msSymbol
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			msSymbol = Value
		End Set
	End Property
	
	Public ReadOnly Property SymbolDisplay() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' An empty symbol is shown as "Current". IIf evaluates both arguments, and
				' msSymbol must not be Nothing because its Length is read.
				SymbolDisplay = CStr(IIf(msSymbol.Length > 0, msSymbol, "Current"))
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public Property SymbolCount() As Integer
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				SymbolCount = mnSymbolCount
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Integer)
			mnSymbolCount = Value
		End Set
	End Property
	
	Public ReadOnly Property SymbolCountText() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' Text form of the count. Script converts it back with CInt before writing the
				' attribute.
				SymbolCountText = Convert.ToString(mnSymbolCount)
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public Property CriteriaRuleType() As enuCriteriaRuleType
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				CriteriaRuleType = mnCriteriaType
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As enuCriteriaRuleType)
			mnCriteriaType = Value
		End Set
	End Property
	
	Public Property CriteriaRuleTypeTemp() As enuCriteriaRuleType
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				CriteriaRuleTypeTemp = mnCriteriaTypeTemp
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As enuCriteriaRuleType)
			mnCriteriaTypeTemp = Value
		End Set
	End Property
	
	Public Property IsUsingPercentage() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				IsUsingPercentage = mbIsUsingPercentage
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbIsUsingPercentage = Value
		End Set
	End Property
	
	Public ReadOnly Property IsTechnicalRule() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' Reads through the CriteriaRuleType getter rather than the field, so any change
				' to that getter also affects this test.
				IsTechnicalRule = CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public ReadOnly Property IsFundamentalRule() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				' Only the three range types count. By this test, enuFundamentalFormula is not a
				' fundamental rule.
				IsFundamentalRule = CriteriaRuleType = enuCriteriaRuleType.enuFundamentalRangeBoth OrElse CriteriaRuleType = enuCriteriaRuleType.enuFundamentalRangeUpperOnly OrElse CriteriaRuleType = enuCriteriaRuleType.enuFundamentalRangeLowerOnly
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public ReadOnly Property IsBlankRule() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				IsBlankRule = CriteriaRuleType = enuCriteriaRuleType.enuBlank
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
	
	Public Property FieldShortName() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				FieldShortName = msFieldShortName
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			msFieldShortName = Value
		End Set
	End Property
	
	Public Property FieldDisplayName() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				FieldDisplayName = msFieldDisplayName
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			msFieldDisplayName = Value
		End Set
	End Property
	
	Public Property Description() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				Description = msDescription
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As String)
			msDescription = Value
		End Set
	End Property
	
	Public Property UpperValue() As Decimal
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				UpperValue = mdecUpperValue
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Decimal)
			mdecUpperValue = Value
		End Set
	End Property
	
	Public Property LowerValue() As Decimal
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				LowerValue = mdecLowerValue
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Decimal)
			mdecLowerValue = Value
		End Set
	End Property
	
	''' <summary>
	''' The permission flags are only stored and copied here; this class does not act on them.
	''' </summary>
	Public Property IsEditable() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				IsEditable = mbIsEditable
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbIsEditable = Value
		End Set
	End Property
	
	Public Property IsViewable() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				IsViewable = mbIsViewable
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbIsViewable = Value
		End Set
	End Property
	
	Public Property IsDeletable() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				IsDeletable = mbIsDeletable
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbIsDeletable = Value
		End Set
	End Property
	
	Public Property IsClonable() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				IsClonable = mbIsClonable
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal Value As Boolean)
			mbIsClonable = Value
		End Set
	End Property
	
	''' <summary>
	''' Copies every settable property into oCriteriaRule. The name is copied only when bIncludeName
	''' is True, so the target can keep its own name. Read-only values such as IsTechnicalRule or
	''' SymbolDisplay follow from the copied fields on the target.
	''' </summary>
	Public Sub CopyTo(ByVal oCriteriaRule As CCriteriaRule, ByVal bIncludeName As Boolean)
		Dim sNativeInfo As String = String.Empty
		Try
			With oCriteriaRule
				If bIncludeName Then .Name = Name

				.RuleText = RuleText
				' Reads through the getter. For a non-technical percentage rule, the target
				' therefore receives the dynamic text computed at this moment, stored as its own
				' msSQLText. The target will still recompute it on read, since its flag is copied
				' too.
				.SQLText = SQLText
				.SymbolCount = SymbolCount
				.UpperValue = UpperValue
				.LowerValue = LowerValue
				.CriteriaRuleType = CriteriaRuleType
				.CriteriaRuleTypeTemp = CriteriaRuleTypeTemp
				.Description = Description
				.FieldDisplayName = FieldDisplayName
				.FieldShortName = FieldShortName
				.IsClonable = IsClonable
				.IsDeletable = IsDeletable
				.IsEditable = IsEditable
				.IsViewable = IsViewable
				.IsUsingPercentage = IsUsingPercentage
				.Symbol = Symbol
			End With
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
	
	''' <summary>
	''' Builds an inclusive range condition on FieldShortName from the bounds mapped through the
	''' symbol list manager. Example: for enuFundamentalRangeBoth on field PE, suppose the mapped
	''' lower and upper values come out as 5 and 20 and NumericToUS renders them as "5" and "20".
	''' The result is then "[PE] &gt;= 5 AND [PE] &lt;= 20 AND [PE] IS NOT NULL".
	''' </summary>
	Private Function CreateDynamicSQLText() As String
		Dim adblDataPoints() As Double
		Dim dblUpper As Double
		Dim dblLower As Double
		Dim sSQL As String
		Dim oSymbolListManager As CSymbolListManager
		
		sSQL = ""
		' Uses the global instance. Clearing the local reference at the end does not affect the
		' global.
		oSymbolListManager = goSymbolListManager
		' If the field's data points cannot be obtained, the literal text "False" is returned in
		' place of a range, and no bound is mapped.
		If Not oSymbolListManager.GetFieldDataPoints(adblDataPoints, FieldShortName) Then
			CreateDynamicSQLText = "False"
			Exit Function
		End If
		
		' Any other type, such as enuFundamentalFormula or enuBlank, leaves sSQL empty, so SQLText
		' reads as an empty string.
		Select Case CriteriaRuleType
			Case enuCriteriaRuleType.enuFundamentalRangeBoth
				dblUpper = oSymbolListManager.GetDataPointValue(adblDataPoints, UpperValue)
				dblLower = oSymbolListManager.GetDataPointValue(adblDataPoints, LowerValue)
				' Placeholder {0} is reused for each occurrence of the field name. Rows whose
				' field is NULL are excluded.
				sSQL = String.Format("[{0}] >= {1} AND [{0}] <= {2} AND [{0}] IS NOT NULL", FieldShortName, BradaTia.modDBUtils.NumericToUS(dblLower), BradaTia.modDBUtils.NumericToUS(dblUpper))
			Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
				dblUpper = oSymbolListManager.GetDataPointValue(adblDataPoints, UpperValue)
				sSQL = String.Format("[{0}] <= {1} AND [{0}] IS NOT NULL", FieldShortName, BradaTia.modDBUtils.NumericToUS(dblUpper))
			Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
				dblLower = oSymbolListManager.GetDataPointValue(adblDataPoints, LowerValue)
				sSQL = String.Format("[{0}] >= {1} AND [{0}] IS NOT NULL", FieldShortName, BradaTia.modDBUtils.NumericToUS(dblLower))
		End Select
		
		oSymbolListManager = Nothing
		
		CreateDynamicSQLText = sSQL
	End Function
	
	''' <summary>
	''' Serializes the rule as one CriteriaRule element, with no XML declaration because
	''' WriteStartDocument is not called. Option Strict Off lets enum, Integer and Decimal values be
	''' passed to WriteAttributeString, converting them to strings. The type is therefore written as
	''' the enum's number.
	''' </summary>
	Public ReadOnly Property Script() As String
		Get
			Dim sNativeInfo As String = String.Empty
			Try
				Dim oStream As System.IO.MemoryStream
				Dim oStreamReader As System.IO.StreamReader
				Dim oWriter As System.Xml.XmlTextWriter
				Dim sXML As String
				
				oStream = New System.IO.MemoryStream
				oWriter = New System.Xml.XmlTextWriter(oStream, System.Text.Encoding.UTF8)
				With oWriter
					.WriteStartElement("CriteriaRule")
					.WriteAttributeString("name", Name)
					.WriteAttributeString("type", CriteriaRuleType)
					' Converts the count text back to Integer, which is then implicitly converted
					' to a string again for the attribute.
					.WriteAttributeString("count", CInt(SymbolCountText))
					.WriteAttributeString("desc", Description)
					.WriteAttributeString("symbol", Symbol)
					
					' Formula rules write RuleText as the element's text. Range rules add field,
					' flag and bound attributes before their text. A blank rule gets only the five
					' common attributes.
					Select Case CriteriaRuleType
						Case enuCriteriaRuleType.enuFundamentalFormula
							.WriteString(RuleText)
						Case enuCriteriaRuleType.enuTechnicalFormula
							.WriteString(RuleText)
						Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly, enuCriteriaRuleType.enuFundamentalRangeLowerOnly, enuCriteriaRuleType.enuFundamentalRangeBoth
							' All attributes must be written before WriteString, because writing
							' text content closes the start tag.
							.WriteAttributeString("field", FieldShortName)
							.WriteAttributeString("fieldDisplay", FieldDisplayName)
							' The flag is stored as "1" or "0". The bounds are written unchanged
							' in either case, so a reader must check usePercent to know how to
							' interpret them.
							.WriteAttributeString("usePercent", IIf(IsUsingPercentage, "1", "0"))
							Select Case CriteriaRuleType
								Case enuCriteriaRuleType.enuFundamentalRangeBoth
									.WriteAttributeString("upperValue", UpperValue)
									.WriteAttributeString("lowerValue", LowerValue)
								Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
									.WriteAttributeString("upperValue", UpperValue)
								Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
									.WriteAttributeString("lowerValue", LowerValue)
							End Select
							.WriteString(RuleText)
						Case enuCriteriaRuleType.enuBlank
					End Select
					
					.WriteEndElement()
				End With
				
				' Flushing pushes buffered output into the MemoryStream before it is read.
				oWriter.Flush()
				
				oStreamReader = New System.IO.StreamReader(oStream)
				' Writing leaves the stream position at the end. Without rewinding, ReadToEnd
				' would return an empty string.
				oStream.Seek(0, System.IO.SeekOrigin.Begin)
				sXML = oStreamReader.ReadToEnd
				' Closed only after reading, because closing the XmlTextWriter also closes the
				' underlying MemoryStream.
				oWriter.Close()
				Script = sXML
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
	End Property
End Class
