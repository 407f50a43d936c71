Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports ObroVia
Imports BradaTia

''' <summary>
''' A strategy's tree of blocks: the node holds its block, and maoTree the blocks that feed it
''' (maoTree(0) the primary line). The root is the strategy's last block. A strategy file
''' (Strategies\&lt;name&gt;.ots) keeps the tree in section "Tree" of its INI table, one key a block:
''' its ProgID and its inputs' IDs; each block keeps its settings in its own section.
''' </summary>
<Serializable()> _
Public Class CVotingTree

    Private Const TREE_SECTION As String = "Tree"
    Private Const ROOT_KEY As String = "_Root"

    Public moBlock As CStrategyBlockBase
    Public maoTree() As CVotingTree = New CVotingTree() {}
    Public mdSettingsDate As Date

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A node for oBlock under sUniqueID, with nElements empty input slots.
    ''' </summary>
    Public Sub New(ByVal oBlock As CStrategyBlockBase, ByVal sUniqueID As String, ByVal nElements As Integer)
        moBlock = oBlock
        oBlock.UniqueID = sUniqueID
        ReDim maoTree(nElements - 1)
    End Sub

    ''' <summary>
    ''' Every node of the tree by its block's unique ID.
    ''' </summary>
    Public Function GetTreeCollection() As SortedList
        Dim colTree As New SortedList
        AddToCollection(colTree, False)
        Return colTree
    End Function

    ''' <summary>
    ''' Every block of the tree by its unique ID.
    ''' </summary>
    Public Function GetStrategies() As SortedList
        Dim colBlocks As New SortedList
        AddToCollection(colBlocks, True)
        Return colBlocks
    End Function

    Private Sub AddToCollection(ByVal colList As SortedList, ByVal bBlocks As Boolean)
        If moBlock Is Nothing Then Exit Sub
        colList(moBlock.UniqueID) = IIf(bBlocks, moBlock, Me)
        For Each oTree As CVotingTree In maoTree
            If oTree IsNot Nothing Then oTree.AddToCollection(colList, bBlocks)
        Next
    End Sub

    Public Function Exists(ByVal sUniqueID As String) As Boolean
        Return GetTreeCollection().Contains(sUniqueID)
    End Function

    ''' <summary>
    ''' A copy of the whole tree, blocks included.
    ''' </summary>
    Public Function Clone() As CVotingTree
        Using oMs As New MemoryStream
            Dim oBf As New BinaryFormatter
            oBf.Serialize(oMs, Me)
            oMs.Position = 0
            Return CType(oBf.Deserialize(oMs), CVotingTree)
        End Using
    End Function

    ''' <summary>
    ''' 0 when oTree has the same blocks joined the same way, 1 otherwise.
    ''' </summary>
    Public Function CompareTo(ByVal oTree As CVotingTree) As Integer
        Return IIf(Describe() = oTree.Describe(), 0, 1)
    End Function

    Private Function Describe() As String
        If moBlock Is Nothing Then Return ""
        Dim sText As String = moBlock.GetType().FullName & ":" & moBlock.UniqueID & "("
        For Each oTree As CVotingTree In maoTree
            If oTree IsNot Nothing Then sText &= oTree.Describe() & ","
        Next
        Return sText & ")"
    End Function

    ''' <summary>
    ''' Writes the tree and every block's settings to the strategy file sPath.
    ''' </summary>
    Public Sub Save(ByVal sPath As String)
        Using oIni As New CIni(sPath, "INI")
            oIni.SaveData(TREE_SECTION, ROOT_KEY, IIf(moBlock Is Nothing, "", moBlock.UniqueID))
            For Each oTree As CVotingTree In GetTreeCollection().Values
                Dim asInputs As New List(Of String)
                For Each oInput As CVotingTree In oTree.maoTree
                    If oInput IsNot Nothing Then asInputs.Add(oInput.moBlock.UniqueID)
                Next
                oIni.SaveData(TREE_SECTION, oTree.moBlock.UniqueID, oTree.moBlock.GetType().FullName & ";" & String.Join(",", asInputs.ToArray()))
            Next
        End Using
        For Each oBlock As CStrategyBlockBase In GetStrategies().Values
            oBlock.SaveSettings(sPath, True)
        Next
    End Sub

    ''' <summary>
    ''' Reads the tree of the strategy file sPath; an empty tree when it holds none.
    ''' </summary>
    Public Shared Function Load(ByVal sPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String) As CVotingTree
        Using oIni As New CIni(sPath, "INI")
            Dim oTree As CVotingTree = LoadNode(oIni, CStr(oIni.LoadData(TREE_SECTION, ROOT_KEY, "")), sPath, sProfilePath, sResultsPath)
            If oTree Is Nothing Then oTree = New CVotingTree
            Return oTree
        End Using
    End Function

    Private Shared Function LoadNode(ByVal oIni As CIni, ByVal sUniqueID As String, ByVal sPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String) As CVotingTree
        If Len(sUniqueID) = 0 Then Return Nothing
        Dim asParts() As String = CStr(oIni.LoadData(TREE_SECTION, sUniqueID, "")).Split(";"c)
        If Len(asParts(0)) = 0 Then Return Nothing
        Dim asInputs() As String = IIf(asParts.Length > 1 AndAlso asParts(1) <> "", asParts(1).Split(","c), New String() {})
        Dim oBlock As CStrategyBlockBase = CVotingEngineLib.CreateStrategyBlock(asParts(0))
        Dim oTree As New CVotingTree(oBlock, sUniqueID, asInputs.Length)
        oBlock.LoadSettings(sPath, sProfilePath, sResultsPath, "")
        If oBlock.SettingsDate > oTree.mdSettingsDate Then oTree.mdSettingsDate = oBlock.SettingsDate
        For i As Integer = 0 To asInputs.Length - 1
            oTree.maoTree(i) = LoadNode(oIni, asInputs(i), sPath, sProfilePath, sResultsPath)
        Next
        Return oTree
    End Function

End Class
