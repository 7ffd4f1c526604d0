Imports System.IO
Imports QUAROVIO.EMAIL2DB
Imports Xunit

''' <summary>
''' Checks the SFDC parts that need no server: the pipe-separated parameter file parser, the fixed
''' SOQL operator list, and the status after a rejected login.
''' </summary>
Public Class SFDCTests

    <Fact>
    Public Sub ParamFileReadsRowsOfFourParts()
        Dim FileName As String = Path.GetTempFileName()
        ' The four rows yield two keys. Rows split on CRLF only, so the bare LF keeps
        ' "bare|string||x" inside Note's value, and Chr(27) turns back into CRLF. Splitting stops
        ' at four parts, which leaves "two|three" intact, and "short|string" is dropped. Keys
        ' ignore case, so the later lastname row replaces LastName with LIKE and Jones.
        File.WriteAllText(FileName, "LastName|string|=|Smith" & vbCrLf &
                                    "Note|textarea||one" & Chr(27) & "two|three" & vbLf & "bare|string||x" & vbCrLf &
                                    "short|string" & vbCrLf &
                                    "lastname|string|LIKE|Jones" & vbCrLf)
        Dim P As New CRM.ParamFile(FileName)
        Assert.Equal(2, P.Keys.Count)
        Assert.True(P.HasItem("lastname"))
        Assert.True(P.HasItem("LastName"))
        Assert.Equal("Jones", P("LASTNAME").Value)
        Assert.Equal("LIKE", P("lastname").Op)
        Assert.Equal("one" & vbCrLf & "two|three" & vbLf & "bare|string||x", P("note").Value)
        Assert.Equal("textarea", P("note").FieldData)
    End Sub

    <Fact>
    Public Sub QueryOperatorListNamesTheSoqlOperators()
        Assert.Equal("=,!=,<,<=,>,>=,LIKE,IN,NOT IN,INCLUDES,EXCLUDES", New SFDC().QueryOperatorList())
    End Sub

    <Fact>
    Public Sub StatusIsNotReadyBeforeLogin()
        Assert.Equal("NOT READY", New SFDC().Status())
    End Sub

    <Fact>
    Public Sub LoginWithTooFewPartsIsAnError()
        Dim C As New SFDC()
        Assert.StartsWith("ERROR: ", C.Login("user|password"))
        Assert.Equal("NOT READY", C.Status())
    End Sub
End Class
