Namespace UI

    ''' <summary>
    ''' Reads rows from a file on disk through CsvStream. Rows come back as string arrays whose
    ''' length can differ from row to row. Nothing marks the end of the file.
    ''' </summary>
    Public Class CsvParser
        Inherits Parser

        Private sr As System.IO.StreamReader = Nothing
        Private csvStrm As CsvStream = Nothing
        Private fileName As String = Nothing

        ''' <summary>
        ''' Reset opens the file here, so a missing or locked file makes the constructor throw.
        ''' </summary>
        Sub New(ByVal fName As String)
            fileName = fName
            Me.Reset()
        End Sub

        ''' <summary>
        ''' Starts reading again from the first row, with a new reader and a new, empty buffer.
        ''' </summary>
        Public Overrides Sub Reset()

            If fileName IsNot Nothing Then
                If csvStrm IsNot Nothing Then
                    csvStrm.Close()
                End If
                sr = New System.IO.StreamReader(fileName)
                csvStrm = New CsvStream(sr)
            End If

        End Sub

        Public Overrides Function GetNextRow() As String()
            Dim res As String() = csvStrm.GetNextRow
            Return res
        End Function

        Public Overrides Sub Close()
            csvStrm.Close()
        End Sub

        ''' <summary>
        ''' Splits a TextReader into cells. It holds up to 4096 chars at a time. pos is the next
        ''' unread char in buffer, and length is the count loaded by the last read.
        ''' </summary>
        Private Class CsvStream : Implements IDisposable
            Private stream As System.IO.TextReader
            Private EOS As Boolean = False
            Private EOL As Boolean = False
            Private buffer(4095) As Char
            Private pos As Integer = 0
            Private length As Integer = 0

            Sub New(ByVal s As System.IO.TextReader)
                stream = s
            End Sub

            Public Overloads Function GetNextRow() As String()

                Dim row As New ArrayList

                Dim cell As String

                While True
                    cell = GetNextItem()

                    If cell Is Nothing Then
                        ' row ended

                        If row.Count = 0 Then
                            ' nothing read: end of the stream
                            Return Nothing
                        End If

                        ' A trailing empty field is lost as well. The line a,b, gives two cells,
                        ' and a line holding only "" counts as blank.
                        If row(row.Count - 1).ToString = "" Then
                            ' drop the empty item read before the line terminator
                            row.RemoveAt(row.Count - 1)
                        End If

                        ' Rows never come back empty. Only the end of the stream returns Nothing.
                        If row.Count <> 0 Then
                            Exit While
                        End If

                        ' blank line: go on with the next line

                    Else
                        ' add my cell to the row array
                        row.Add(cell)

                    End If

                End While

                Dim retvals As String()
                retvals = DirectCast(row.ToArray(GetType(String)), String())
                Return retvals
            End Function

            Public Sub Close()
                If stream IsNot Nothing Then
                    Dispose()
                End If
            End Sub

            ''' <summary>
            ''' Returns the next cell, then Nothing once after each line end, and Nothing at the end
            ''' of the stream. Leading spaces are dropped and trailing spaces are kept. Commas and
            ''' line breaks inside an open quote stay in the cell.
            ''' </summary>
            Public Function GetNextItem() As String

                ' if last call to GetNextItem hit the EOL
                ' this tells the calling function a line has ended
                If EOL Then
                    EOL = False
                    Return Nothing
                End If

                ' state of the current item only; it does not persist between calls
                Dim inquotes As Boolean = False
                Dim begincell As Boolean = True
                Dim quoteClosed As Boolean = False
                Dim quoteChar As Char = """"c

                Dim b As New System.Text.StringBuilder

                While True

                    ' eat the next char
                    Dim c As Char = GetNextChar(True)

                    If EOS Then

                        ' A non-empty cell is still returned at the end of the stream, so a last
                        ' line without a terminator keeps its final cell. The following call
                        ' returns Nothing, which closes that row.
                        Return CStr(IIf(b.Length > 0, b.ToString, Nothing))

                    ElseIf (quoteClosed OrElse Not inquotes) AndAlso c = ","c Then
                        ' end of the item
                        Return b.ToString

                    ElseIf (begincell OrElse quoteClosed OrElse Not inquotes) AndAlso (c = Chr(10) OrElse c = Chr(13)) Then
                        ' end of the row; the next call to GetNextItem reports it
                        EOL = True
                        ' CR LF counts as one terminator, and a lone CR or LF also ends the row.
                        ' The peek may refill the buffer.
                        If c = Chr(13) Then
                            If GetNextChar(False) = Chr(10) Then
                                GetNextChar(True)
                            End If
                        End If
                        Return b.ToString

                    Else

                        ' Spaces before an opening quote are skipped too, so the cell is still
                        ' read as quoted.
                        If begincell AndAlso c = " "c Then
                            ' ignore whitespace at the beginning of the cell

                        ElseIf begincell AndAlso (c = """"c OrElse c = "'"c) Then
                            ' do not add the opening quote to the buffer
                            inquotes = True
                            quoteChar = c
                            begincell = False
                            Continue While

                        ElseIf begincell Then
                            ' the first non-whitespace char of an unquoted cell
                            begincell = False
                            b.Append(c)

                        Else

                            ' Either quote char can open a cell, and only the same char closes
                            ' it. Only a double quote after a quote is taken as an escape, so a
                            ' doubled single quote does not give a literal single quote.
                            If c = quoteChar AndAlso inquotes Then
                                ' a doubled quote is a literal quote, otherwise the quote ends the cell
                                If GetNextChar(False) = """"c Then
                                    b.Append(GetNextChar(True))
                                Else
                                    ' Chars after the closing quote are still appended until a
                                    ' comma or line end.
                                    quoteClosed = True
                                End If
                                Continue While
                            End If

                            b.Append(c)

                        End If
                    End If

                End While
            End Function

            Public Function GetNextChar(ByVal eat As Boolean) As Char
                ' eat determines whether the next call to GetNextChar
                ' reads the same character again or the next one

                ' if we don't have any data in our buffer
                If pos >= length Then
                    ' ReadBlock returns fewer chars than asked only at the end of the stream, so
                    ' zero means nothing is left.
                    length = stream.ReadBlock(buffer, 0, buffer.Length)

                    ' if we got zero chars from the stream ...
                    If length = 0 Then
                        EOS = True
                        ' This char is only a placeholder. Callers test EOS before using it.
                        Return Chr(92)
                    End If

                    pos = 0
                End If

                ' eat the char already pre-loaded
                If eat Then
                    pos += 1
                    Return buffer(pos - 1)
                End If

                Return buffer(pos)
            End Function

            Public Sub Dispose() Implements IDisposable.Dispose

                If stream IsNot Nothing Then
                    stream.Close()
                    stream.Dispose()
                    ' Clearing the field makes a second Close or Dispose do nothing.
                    stream = Nothing
                End If

            End Sub
        End Class

    End Class

End Namespace
