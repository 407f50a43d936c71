Option Strict Off
Option Explicit On

''' <summary>
''' The strategy blocks and indicators the flowchart and the charts can add.
''' </summary>
Public Module modSDK

    ''' <summary>
    ''' Block ProgIDs and their names: the voting engine's own blocks; plug-in blocks add theirs.
    ''' </summary>
    Public gcolAllStrategyBlocksPath As SortedList = OwnBlocks()

    ''' <summary>
    ''' Indicator names and their ProgIDs, as plug-ins register them.
    ''' </summary>
    Public gcolAllIndicators As New SortedList

    Private Function OwnBlocks() As SortedList
        Dim colBlocks As New SortedList
        For Each oType As Type In GetType(modSDK).Assembly.GetTypes()
            If oType.IsSubclassOf(GetType(CBlockBase)) AndAlso Not oType.IsAbstract Then
                colBlocks.Add(oType.FullName, CType(Activator.CreateInstance(oType), CBlockBase).Name())
            End If
        Next
        Return colBlocks
    End Function

End Module
