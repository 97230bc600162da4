' Builds a byte permutation keyed by the text from OwnerInformation.Name and XORs data with an
' RC4-style keystream drawn from it. The constructor shuffles the permutation once. Each Decrypt
' call runs on a copy of it, so every call restarts the keystream from the same state, and
' applying the same call twice gives back the input.
Imports System.Text
Class OwnerKeyCipher
    Private m_mapping(255) As Integer

    Sub New()
        Dim i, j, t As Integer
        For i = 0 To 255
            m_mapping(i) = i
        Next
        Dim keyStringBuilder As StringBuilder = New StringBuilder
        keyStringBuilder.Append(OwnerInformation.Name())
        If keyStringBuilder.Length = 0 Then
            keyStringBuilder.Append("Copyright (c) 2004 JalleDex")
        End If
        ' Doubles the key until it is at least 100 characters long, e.g. 30 → 60 → 120.
        Do While keyStringBuilder.Length < 100
            keyStringBuilder.Append(keyStringBuilder)
        Loop
        For i = 0 To 255
            j = (j + m_mapping(i) + Asc(keyStringBuilder.Chars(i Mod keyStringBuilder.Length))) Mod 256
            t = m_mapping(i)
            m_mapping(i) = m_mapping(j)
            m_mapping(j) = t
        Next
    End Sub

    Function Decrypt(ByVal data As Byte()) As Byte()
        ' Works on a clone so m_mapping stays unchanged between calls.
        Dim tm As Integer() = CType(m_mapping.Clone, Integer())
        Dim i, j, k, t As Integer
        j = 0
        k = 0
        Dim str2(data.Length - 1) As Byte
        For i = 0 To data.Length - 1
            j = (j + 1) Mod 256
            k = (k + tm(j)) Mod 256
            t = tm(j)
            tm(j) = tm(k)
            tm(k) = t
            str2(i) = CType(data(i) Xor tm((tm(j) + tm(k)) Mod 256), Byte)
        Next
        Return str2
    End Function

    Function Encrypt(ByVal data As Byte()) As Byte()
        ' XOR with an identical keystream undoes itself, so one routine serves both directions.
        Return Decrypt(data)
    End Function
End Class
