''' <summary>
''' Holds one direction's clues in an array that must be in ascending ClueNo order, since every
''' lookup is a binary search on that number. GetClue returns the matching clue, NextClueNo and
''' PreviousClueNo the neighbouring number with wrap-around, and GetAllClues the stored array
''' itself.
''' </summary>
Public Class Clues

    Private clueList As Clue()


    Friend Sub New(ByVal clueList As Clue())
        Me.clueList = clueList
    End Sub

    ''' <summary>
    ''' clueNo must be present: the loop exits only on a match. For numbers 1, 4, 7, 9 and clueNo 7,
    ''' iMid is 1 (4 is lower) so lbound becomes 2, then iMid 2 matches.
    ''' </summary>
    Friend Function GetClue(ByVal clueNo As Integer) As Clue
        Dim iMid, ubound, lbound As Integer
        lbound = 0
        ubound = clueList.Length - 1
        While (True)
            iMid = (lbound + ubound) \ 2
            If clueList(iMid).ClueNo = clueNo Then
                Return clueList(iMid)
            ElseIf clueList(iMid).ClueNo > clueNo Then
                ubound = iMid - 1
            Else
                lbound = iMid + 1
            End If
        End While
    End Function


    ' next clue no, wrapping around to the first one
    Friend Function NextClueNo(ByVal clueNo As Integer) As Integer
        Dim iMid, ubound, lbound As Integer
        lbound = 0
        ubound = clueList.Length - 1
        While (True)
            iMid = (lbound + ubound) \ 2
            If clueList(iMid).ClueNo = clueNo Then
                ' With numbers 1, 4, 7, the next of 7 wraps to 1.
                If (iMid + 1) < clueList.Length Then
                    Return clueList(iMid + 1).ClueNo
                Else
                    Return clueList(0).ClueNo
                End If
            ElseIf clueList(iMid).ClueNo > clueNo Then
                ubound = iMid - 1
            Else
                lbound = iMid + 1
            End If
        End While
    End Function

    Friend Function PreviousClueNo(ByVal clueNo As Integer) As Integer
        Dim iMid, ubound, lbound As Integer
        lbound = 0
        ubound = clueList.Length - 1
        While (True)
            iMid = (lbound + ubound) \ 2
            If clueList(iMid).ClueNo = clueNo Then
                ' Past the start it wraps: the previous of 1 is 7.
                If iMid > 0 Then
                    Return clueList(iMid - 1).ClueNo
                Else
                    Return clueList((clueList.Length - 1)).ClueNo
                End If
            ElseIf clueList(iMid).ClueNo > clueNo Then
                ubound = iMid - 1
            Else
                lbound = iMid + 1
            End If
        End While
    End Function

    Friend Function GetAllClues() As Clue()
        Return Me.clueList
    End Function

End Class
