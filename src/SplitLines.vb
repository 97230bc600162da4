' Wraps a string into lines that fit a pixel width, measured with the supplied Graphics and the
' current Font. Font must be assigned before Width or SplitIntoLines, because both measure with
' m_font. The class owns its font: it disposes the previous one on reassignment and the current
' one in Dispose. It leaves the Graphics to the caller.
Imports System.Drawing
Imports System.Collections
Public Class SplitLines
    Implements IDisposable

    Private m_graphics As Graphics
    Private m_font As Font
    Private m_width As Integer
    ''' <summary>
    ''' Character index where the prefix scan starts, taken as width divided by the width of "M".
    ''' For example, width 200 and an "M" 10 px wide give 20, so the first prefix measured has 21
    ''' characters.
    ''' </summary>
    Private m_start As Integer

    Public Sub New(ByVal g As Graphics, ByVal width As Integer)
        m_graphics = g
        m_width = width
    End Sub

    Public Property Font() As Font
        Get
            Return m_font
        End Get
        Set(ByVal Value As Font)
            ' Releases the font being replaced, because fonts passed in become owned here.
            If m_font IsNot Nothing Then
                m_font.Dispose()
                m_font = Nothing
            End If
            m_font = Value
            m_start = m_width \ m_graphics.MeasureString("M", m_font).ToSize.Width
        End Set
    End Property

    Public WriteOnly Property Width() As Integer
        Set(ByVal Value As Integer)
            m_width = Value
            m_start = m_width \ m_graphics.MeasureString("M", m_font).ToSize.Width
        End Set
    End Property

    ''' <summary>
    ''' Measures the whole remaining text and keeps it as one line if it fits. Otherwise it measures
    ''' longer prefixes, remembering in n the last space or hyphen that still fits, and cuts the
    ''' line there.
    ''' </summary>
    Public Function SplitIntoLines(ByVal clue As String) As String()
        Dim str As String()
        Dim n As Integer = -1 '1 before first space found
        Dim lst As New ArrayList
        Dim i, i2 As Integer
        Dim s As SizeF
        Do
            If m_graphics.MeasureString(clue, m_font).Width > m_width Then
                'loop through to see how many characters we can squeeze in.

                For i = m_start To clue.Length - 1
                    s = m_graphics.MeasureString(clue.Substring(0, i + 1), m_font)
                    If s.Width <= m_width Then
                        If clue.Chars(i) = " " OrElse clue.Chars(i) = "-" Then
                            n = i
                        End If
                    Else
                        'Too long! Line must end in word space or '-' - find the last...
                        'Assuming we have spaces (and don't just have it too long)...
                        If n = -1 Then
                            ' No break fitted, so it searches back from the overflowing character
                            ' for a space or hyphen.
                            n = i
                            For i2 = n To 0 Step -1
                                If clue.Chars(i2) = " " OrElse clue.Chars(i2) = "-" Then
                                    n = i2
                                    Exit For
                                End If
                            Next
                        End If
                        Exit For
                    End If
                Next

                'safety catch for unwrappable length (eg 100ft of "squeal" with no spaces
                If n = -1 Then
                    lst.Add(clue)
                    n = clue.Length
                Else
                    ' A hyphen stays at the end of the line and a space is dropped. "well-known"
                    ' cut at index 4 gives "well-".
                    If clue.Chars(n) <> " " Then n += 1
                    lst.Add(clue.Substring(0, n))
                End If
                ' Leading spaces are trimmed so the next line does not start blank. n is reset for
                ' the next pass.
                clue = clue.Substring(n).TrimStart({" "c})
                n = -1
            Else
                lst.Add(clue)
                clue = ""
            End If
        Loop While clue.Length <> 0
        ReDim str(lst.Count - 1)
        Array.Copy(lst.ToArray, 0, str, 0, lst.Count)
        Return str
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        If m_font IsNot Nothing Then m_font.Dispose()
        m_font = Nothing
    End Sub

End Class
