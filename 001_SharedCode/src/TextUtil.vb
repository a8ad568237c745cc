' String helpers for blank checks, stripping line breaks and HTML, and shortening text to fit a
' WinForms Label. RemoveAllHTML chains the removers, and FitTextToLabel measures every candidate
' through GetTextSize.
Imports System.Text.RegularExpressions
Imports System.Drawing.Font
Imports System.Drawing.Graphics

Public Class TextUtil

    Public Shared Function IsBlank(ByVal text As String) As Boolean
        Dim letter As Integer
        ' Only the space character counts as blank, so a tab makes the result False, while an
        ' empty string is blank.
        For letter = 0 To text.Length - 1
            If Not text(letter) = " " Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Shared Function RemoveCartridgeReturns(ByVal text As String) As String
        ' Only CR-LF pairs are removed; a lone CR or LF stays in the text.
        Return text.Replace(vbCr & vbLf, "")
    End Function

    Public Shared Function RemoveHTMLComments(ByVal htmlText As String) As String
        Dim commentStartIndex As Integer
        Dim commentEndIndex As Integer
        Do While htmlText.IndexOf("<!--") <> -1
            commentStartIndex = htmlText.IndexOf("<!--")
            commentEndIndex = htmlText.IndexOf("-->")
            ' Each pass pairs the first opening marker with the first closing marker, and Replace
            ' removes every copy of that comment text. For "a<!--x-->b" the start is 1, the end 6
            ' and the length 6 - 1 + 3 = 8, leaving "ab".
            htmlText = htmlText.Replace(htmlText.Substring(commentStartIndex, commentEndIndex - commentStartIndex + 3), "")
        Loop

        Return htmlText

    End Function

    Public Shared Function RemoveAllHTML(ByVal htmlText As String) As String
        Dim objRegExp As Object
        Dim newString As String

        Try
            'Cart returns brake the regex leave.
            htmlText = RemoveCartridgeReturns(htmlText)
            htmlText = RemoveHTMLComments(htmlText)

            ' A tag is "<", then any run of characters other than ">" and quotes, or quoted runs
            ' closed by the same quote through \1, up to ">". A ">" inside a quoted attribute
            ' therefore does not end the tag.
            objRegExp = New Regex("<(?:[^>'""]|(['""]).*?\1)*>")

            newString = objRegExp.Replace(htmlText, "")
            objRegExp = Nothing

            Return RemoveCartridgeReturns(newString)

        Catch ex As Exception
            Throw New Exception("HTML text is not valid. " & ex.Message, ex)
        End Try
    End Function

    Public Shared Function GetTextSize(ByVal text As String, ByRef theLabel As Label) As SizeF
        Dim measureGraphics As Graphics
        Dim theTextSize As SizeF
        measureGraphics = theLabel.CreateGraphics()
        theTextSize = measureGraphics.MeasureString(text, theLabel.Font)
        measureGraphics.Dispose()
        Return theTextSize
    End Function

    Public Shared Function FitTextToLabel(ByVal text As String, ByRef theLabel As Label, Optional ByVal offset As Integer = 0) As String
        Dim theTextSize As SizeF
        Dim dotsTextSize As SizeF
        Dim dotsSize As Integer

        dotsTextSize = TextUtil.GetTextSize("...", theLabel)
        dotsSize = CInt(dotsTextSize.Width)

        theTextSize = TextUtil.GetTextSize(text, theLabel)
        ' The room for text is the label width less offset and the width of "...". For a 100-wide
        ' label, zero offset and 12-wide dots, characters come off the end one at a time until the
        ' text is under 88 wide, and then "..." is added.
        If theTextSize.Width > theLabel.Width - offset - dotsSize Then
            Do Until text = "" Or theTextSize.Width < theLabel.Width - offset - dotsSize
                text = text.Remove(text.Length - 1, 1)
                theTextSize = TextUtil.GetTextSize(text, theLabel)
            Loop
            text = text & "..."
        End If
        Return text
    End Function


    Public Shared Function RemoveLastChar(ByVal originalText As String, ByVal lastChar As String) As String
        If originalText Is Nothing Then
            Return ""
        End If
        If originalText.EndsWith(lastChar) Then
            originalText = originalText.Substring(0, originalText.Length - 1)
        End If
        Return originalText
    End Function

    Public Shared Function NothingToBlank(ByVal value As String) As String
        If value Is Nothing Then
            value = ""
        End If
        Return value
    End Function

End Class
