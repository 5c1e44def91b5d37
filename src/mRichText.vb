Imports System.Text.RegularExpressions
'''<summary>
''' routines for working with windows forms RichTextBoxes
''' </summary>
Module mRichText

    ''' <summary>
    ''' Appends sStr and formats only that part: bold when Bold1Italic2 is 1, italic for any other
    ''' value. A FontSize of 0 means the box's own size.
    ''' </summary>
    Public Sub AppendTextRT(ByRef rtbBox As System.Windows.Forms.RichTextBox, sStr As String, Bold1Italic2 As Integer, Optional FontSize As Single = 0)
        Dim iOldLen As Integer
        iOldLen = rtbBox.TextLength
        ' AppendText keeps the formatting of the text already in the box.
        rtbBox.AppendText(sStr)
        rtbBox.SelectionStart = iOldLen
        rtbBox.SelectionLength = sStr.Length
        If FontSize = 0 Then FontSize = rtbBox.Font.Size
        If Bold1Italic2 = 1 Then
            rtbBox.SelectionFont = New Font(rtbBox.Font.OriginalFontName, FontSize, Drawing.FontStyle.Bold)
        Else
            rtbBox.SelectionFont = New Font(rtbBox.Font.OriginalFontName, FontSize, Drawing.FontStyle.Italic)
        End If
        ' Collapsing the selection leaves the caret at the start of the appended text.
        rtbBox.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Only the first occurrence that Find returns is formatted; text that is not in the box
    ''' changes nothing.
    ''' </summary>
    Public Sub HighlightTextRT(ByRef rtbBox As System.Windows.Forms.RichTextBox, sStr As String, Bold1Italic2 As Integer, Optional FontSize As Single = 0)
        Dim iStrPos As Integer
        iStrPos = rtbBox.Find(sStr)
        If iStrPos = -1 Then Exit Sub
        rtbBox.SelectionStart = iStrPos
        rtbBox.SelectionLength = sStr.Length
        If FontSize = 0 Then FontSize = rtbBox.Font.Size
        If Bold1Italic2 = 1 Then
            rtbBox.SelectionFont = New Font(rtbBox.Font.OriginalFontName, FontSize, Drawing.FontStyle.Bold)
        Else
            rtbBox.SelectionFont = New Font(rtbBox.Font.OriginalFontName, FontSize, Drawing.FontStyle.Italic)
        End If
        rtbBox.SelectionLength = 0
    End Sub

    Public Sub HighlightMultTextRT(ByRef rtbBox As System.Windows.Forms.RichTextBox, sStr As String, Bold1Italic2 As Integer, Optional FontSize As Single = 0)
        Dim sRTBtext As String
        'This finds and hilights all words

        sRTBtext = rtbBox.Text
        ' sStr is escaped, so characters such as "." or "(" match themselves. A match is not glued
        ' to a word character on either side, and case is ignored.
        Dim MyWord As Regex = New Regex("(?<!\w)" + Regex.Escape(sStr) + "(?!\w)", RegexOptions.IgnoreCase)
        Dim match As MatchCollection = MyWord.Matches(sRTBtext)
        Dim m As Match

        If FontSize = 0 Then FontSize = rtbBox.Font.Size
        For Each m In match
            rtbBox.SelectionStart = m.Index
            rtbBox.SelectionLength = m.Length

            If Bold1Italic2 = 1 Then
                rtbBox.SelectionFont = New Font(rtbBox.Font.OriginalFontName, FontSize, Drawing.FontStyle.Bold)
            Else
                rtbBox.SelectionFont = New Font(rtbBox.Font.OriginalFontName, FontSize, Drawing.FontStyle.Italic)
            End If
            rtbBox.SelectionLength = 0
        Next
    End Sub

#Region "Find text within a RTF box"
    ''' <summary>
    ''' Each branch maps the match-case, whole-word and direction choices to one RichTextBoxFinds
    ''' combination. Find selects the match it returns, and -1 means no match.
    ''' </summary>
    Public Sub FindInRTF(Richtextbox1 As System.Windows.Forms.RichTextBox, sSearchText As String, bMatchCase As Boolean, bWholeWord As Boolean, bSearchDown As Boolean)
        Dim iFoundAt As Integer
        'Input string, Match case check, Search down radio button
        If bMatchCase = True Then
            If bWholeWord Then
                If bSearchDown Then
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.WholeWord)
                Else
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.WholeWord Or RichTextBoxFinds.Reverse)
                End If
            Else
                If bSearchDown Then
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.MatchCase)
                Else
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.Reverse)
                End If
            End If
        Else
            If bWholeWord Then
                If bSearchDown Then
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.WholeWord)
                Else
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.WholeWord Or RichTextBoxFinds.Reverse)
                End If
            Else
                If bSearchDown Then
                    iFoundAt = Richtextbox1.Find(sSearchText)
                Else
                    iFoundAt = Richtextbox1.Find(sSearchText, RichTextBoxFinds.Reverse)
                End If
            End If
        End If
        If iFoundAt = -1 Then MsgBox("The text: " & sSearchText & " is not found.")
    End Sub
    ''' <summary>
    ''' Colours every match orange rather than moving to the next one. Find selects each match, and
    ''' SelectionBackColor acts on that selection. Upward, each search ends before the end of the
    ''' match found last.
    ''' </summary>
    Public Sub FindNextInRTF(Richtextbox1 As System.Windows.Forms.RichTextBox, sSearchText As String, bMatchCase As Boolean, bWholeWord As Boolean, bSearchDown As Boolean)
        Dim iFoundAt As Integer = 0
        Dim iEnd As Integer = Richtextbox1.TextLength
        'Input string, Match case check, Search down radio button
        While iFoundAt <> -1
            If bMatchCase = True Then
                If bWholeWord Then
                    If bSearchDown Then
                        iFoundAt = Richtextbox1.Find(sSearchText, iFoundAt, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.WholeWord)
                    Else
                        iFoundAt = Richtextbox1.Find(sSearchText, 0, iEnd, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.WholeWord Or RichTextBoxFinds.Reverse)
                    End If
                Else
                    If bSearchDown Then
                        iFoundAt = Richtextbox1.Find(sSearchText, iFoundAt, RichTextBoxFinds.MatchCase)
                    Else
                        iFoundAt = Richtextbox1.Find(sSearchText, 0, iEnd, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.Reverse)
                    End If
                End If
            Else
                If bWholeWord Then
                    If bSearchDown Then
                        iFoundAt = Richtextbox1.Find(sSearchText, iFoundAt, RichTextBoxFinds.WholeWord)
                    Else
                        iFoundAt = Richtextbox1.Find(sSearchText, 0, iEnd, RichTextBoxFinds.WholeWord Or RichTextBoxFinds.Reverse)
                    End If
                Else
                    If bSearchDown Then
                        iFoundAt = Richtextbox1.Find(sSearchText, iFoundAt, RichTextBoxFinds.None)
                    Else
                        iFoundAt = Richtextbox1.Find(sSearchText, 0, iEnd, RichTextBoxFinds.Reverse)
                    End If
                End If
            End If
            If iFoundAt <> -1 Then
                ' change the background color of selected string
                Richtextbox1.SelectionBackColor = Color.Orange
                ' Restarting one past the match start also finds overlapping occurrences, as does
                ' ending an upward search one short of the match's end.
                iEnd = iFoundAt + sSearchText.Length - 1
                iFoundAt = iFoundAt + 1
            End If
        End While
        ' Deselecting keeps the last match from staying selected.
        Richtextbox1.DeselectAll()
    End Sub
#End Region

    Public Function GetWordUnderMouse(ByRef Rtf As RichTextBox, X As Integer, Y As Integer) As String
        'Extract the word below the mouse
        On Error Resume Next
        Dim i As Integer, lsChr As String, end_space As Integer, start_space As Integer
        Dim lnStart As Integer, pointTest As Point, lsResult As String, rtbtext As String, lnTextLength As Integer

        lsResult = vbNullString
        pointTest = New Point(X, Y)
        With Rtf
            lnTextLength = Len(.Text)
            rtbtext = .Text
            ' Mid counts from 1, so the character under the pointer is at lnStart + 1. A word at
            ' the start or the end of the text runs to that end.
            lnStart = .GetCharIndexFromPosition(pointTest) + 1
            start_space = 1
            end_space = lnTextLength + 1

            If lnStart > 0 Then
                For i = lnStart To 1 Step -1
                    lsChr = Mid(rtbtext, i, 1)
                    If i = 1 Then Exit For
                    ' Only space, CR and LF end a word; tabs and punctuation stay part of it.
                    If lsChr = " " Or lsChr = vbCr Or lsChr = vbLf Then
                        start_space = i + 1
                        Exit For
                    End If
                Next i

                For i = lnStart To lnTextLength
                    If i = lnTextLength Then Exit For
                    lsChr = Mid(rtbtext, i, 1)
                    If lsChr = " " Or lsChr = vbCr Or lsChr = vbLf Then
                        end_space = i
                        Exit For
                    End If
                Next i

                If end_space >= start_space Then
                    lsResult = Trim$(Mid(rtbtext, start_space, end_space - start_space))
                End If
            End If
        End With

        GetWordUnderMouse = lsResult
    End Function
End Module
