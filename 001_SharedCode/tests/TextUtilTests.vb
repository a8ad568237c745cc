Imports System.Windows.Forms

Public Class TextUtilTests
    <Fact>
    Public Sub BlanksAndLineBreaks()
        Assert.True(TextUtil.IsBlank("   "))
        Assert.True(TextUtil.IsBlank(""))
        ' Only spaces count as blank; a tab makes the text non-blank.
        Assert.False(TextUtil.IsBlank(" " & vbTab))
        ' A CR LF pair is removed entirely while a lone CR stays: "a",CRLF,"b",CR,"c" becomes
        ' "ab",CR,"c".
        Assert.Equal("ab" & vbCr & "c", TextUtil.RemoveCartridgeReturns("a" & vbCrLf & "b" & vbCr & "c"))
    End Sub

    <Fact>
    Public Sub StripsCommentsAndTags()
        Assert.Equal("a b", TextUtil.RemoveHTMLComments("a<!-- x --> b<!-- x -->"))
        ' A ">" inside a quoted attribute value does not end the tag, and the trailing line break
        ' is dropped too.
        Assert.Equal("Hello world", TextUtil.RemoveAllHTML("<p title=""x>y"">Hello <!-- c --><b>world</b></p>" & vbCrLf))
        Assert.Throws(Of Exception)(Function() TextUtil.RemoveAllHTML("a --> <!-- b"))
        Dim loneLessThan As String = "a < b" & New String("c"c, 40)
        ' A "<" with no closing ">" must come back unchanged. The 10-second wait makes a stripping
        ' loop that never ends fail the test instead of hanging it.
        Dim strip As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() TextUtil.RemoveAllHTML(loneLessThan))
        Assert.True(strip.Wait(10000))
        Assert.Equal(loneLessThan, strip.Result)
    End Sub

    <Fact>
    Public Sub LastCharAndNothing()
        Assert.Equal("a,b", TextUtil.RemoveLastChar("a,b,", ","))
        Assert.Equal("a", TextUtil.RemoveLastChar("a", ","))
        Assert.Equal("", TextUtil.RemoveLastChar(Nothing, ","))
        Assert.Equal("", TextUtil.NothingToBlank(Nothing))
    End Sub

    <Fact>
    Public Sub FitsTextToALabelWithDots()
        Using label As New Label
            label.Width = 80
            Assert.Equal("ab", TextUtil.FitTextToLabel("ab", label))
            Dim fitted As String = TextUtil.FitTextToLabel(New String("W"c, 40), label)
            Assert.EndsWith("...", fitted)
            Assert.True(TextUtil.GetTextSize(fitted, label).Width < 80 + TextUtil.GetTextSize("W", label).Width)
            Assert.True(fitted.Length < 43)
        End Using
    End Sub
End Class
