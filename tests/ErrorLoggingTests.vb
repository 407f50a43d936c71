Imports System.IO
Imports Xunit

''' <summary>
''' Component error logging as the parts offer it, all through ObroVia.modOTError. Its log and
''' flag are process-wide, so these tests share one collection.
''' </summary>
<Collection("modOTError")>
Public Class ErrorLoggingTests

    Private Shared Function NewLogFolder() As String
        ' Each test logs into a new empty folder named with a GUID, so any log found there was
        ' written by that test.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "OTErrorLog" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    <Fact>
    Public Sub ComponentErrorIsLoggedAndFlaggedUntilReset()
        Dim sFolder As String = NewLogFolder()
        Dim oLib As New OTPatternsThree2009.CPatternsLib()
        oLib.InitError(sFolder, "patterns.log")
        ' The shared flag is cleared before the error is provoked, so a flag left set by another
        ' test can't pass the check.
        oLib.ResetError()

        ' The error is logged with code -2 and the method's name, and the flag is raised until
        ' ResetError.
        oLib.TestErrorHandling(False)

        Dim sLog As String = File.ReadAllText(Path.Combine(sFolder, "patterns.log"))
        Assert.Contains("Error -2: Testing error handling", sLog)
        Assert.Contains("TestErrorHandling", sLog)
        Assert.True(oLib.ErrorOccurred())
        oLib.ResetError()
        Assert.False(oLib.ErrorOccurred())
    End Sub

    <Fact>
    Public Sub FilteredErrorIsNotLogged()
        Dim sFolder As String = NewLogFolder()
        OTMBTrading2009.modMBTrading.InitError(sFolder, "mbt.log")
        ' The filter on "Exception" with code -1 keeps the error that the other library raises
        ' below out of both the log and the flag, since both are shared through modOTError.
        OTMBTrading2009.modMBTrading.AddFilterException("Exception", -1)
        OTMBTrading2009.modMBTrading.ResetError()

        Dim oLib As New ZennoDex.CPatternsLib()
        oLib.TestErrorHandling(True)

        Assert.False(OTMBTrading2009.modMBTrading.ErrorOccurred())
        Dim sLogFile As String = Path.Combine(sFolder, "mbt.log")
        ' The log may not exist at all; if it does, it must not contain the test error.
        Assert.False(File.Exists(sLogFile) AndAlso File.ReadAllText(sLogFile).Contains("Testing error handling"))
    End Sub

End Class
