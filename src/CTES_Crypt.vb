' Turns a masked string into text in two stages. UnMask maps each recognised symbol to a digit,
' '.' or '#'. Decrypt splits that on '#' into numeric tokens, scales each by its position and the
' key, and reads the result as a binary character code. TokenKey starts at 1 and changes only
' when CreateKey succeeds. A failed Decrypt returns Nothing and sets the flag that IsKeyInvalid
' reports.
Module CTES_Crypt

    ''' <summary>
    ''' Key used by Decrypt; stays 1 until a CreateKey call succeeds.
    ''' </summary>
    Private TokenKey As Integer = 1
    Private InvalidKey As Boolean = False

    ''' <summary>
    ''' Prepends each remainder of repeated halving, then left-pads to eight characters: 5 gives
    ''' remainders 1, 0, 1, so "101", padded to "00000101".
    ''' </summary>
    Function Dec_To_Bin(ByVal StrText As String)
        Dim Result As String = Nothing
        If IsNumeric(StrText) = True Then
            Dim Dec As Integer = StrText
            Do
                Result = (Dec Mod 2) & Result
                Dec \= 2
            Loop Until Dec = 0
        End If
        If Len(Result) < 8 Then
            Result = Result.PadLeft(8, "0")
        End If
        Return Result
    End Function


    ''' <summary>
    ''' Walks Bin from its last character to its first, adding 2^(Ctr-1) for each character Val does
    ''' not read as 0, so "101" gives 1 + 4 = 5.
    ''' </summary>
    Function Bin_To_Dec(ByVal Bin As String)
        Dim Sum As Double = 0
        Dim Position As Integer = Len(Bin)
        Dim Ctr As Integer = 0
        For Ctr = 1 To Position
            Dim Digit As Integer = Val(Mid(Bin, Position, 1))
            Position -= 1
            If Digit <> 0 Then
                Sum += 2 ^ (Ctr - 1)
            End If
        Next
        Return Sum
    End Function

    Public Function IsKeyInvalid() As Boolean
        Return InvalidKey
    End Function

    ''' <summary>
    ''' Twelve symbols map to 0 to 9, '.' or '#'; any other character is dropped without advancing
    ''' CipherCtr. Unfilled slots hold Nothing and add nothing when joined, so an empty Cipher
    ''' returns Nothing.
    ''' </summary>
    Public Function UnMask(ByVal Cipher As String) As String
        Dim CipherAsciis(Cipher.Length) As String
        Dim CipherCtr As Integer = 0
        For Each CipherLetter As Char In Cipher
            Select Case CipherLetter
                Case "ή"
                    CipherAsciis(CipherCtr) = "0"
                    CipherCtr += 1
                Case "Ⱡ"
                    CipherAsciis(CipherCtr) = "1"
                    CipherCtr += 1
                Case "◊"
                    CipherAsciis(CipherCtr) = "2"
                    CipherCtr += 1
                Case "ⱷ"
                    CipherAsciis(CipherCtr) = "3"
                    CipherCtr += 1
                Case "┐"
                    CipherAsciis(CipherCtr) = "4"
                    CipherCtr += 1
                Case "§"
                    CipherAsciis(CipherCtr) = "5"
                    CipherCtr += 1
                Case "ꜗ"
                    CipherAsciis(CipherCtr) = "6"
                    CipherCtr += 1
                Case "└"
                    CipherAsciis(CipherCtr) = "7"
                    CipherCtr += 1
                Case "ⱴ"
                    CipherAsciis(CipherCtr) = "8"
                    CipherCtr += 1
                Case "┌"
                    CipherAsciis(CipherCtr) = "9"
                    CipherCtr += 1
                Case "ὺ" : CipherAsciis(CipherCtr) = "."
                    CipherCtr += 1
                Case "□" : CipherAsciis(CipherCtr) = "#"
                    CipherCtr += 1
            End Select
        Next
        Dim Result As String = Nothing
        For Each Chars As String In CipherAsciis
            Result += Chars
        Next
        Return Result
    End Function

    Public Function Decrypt(ByVal Cipher As String) As String
        Dim CipherTokens(Cipher.Length) As String
        Dim TokenCtr As Integer = 0
        Dim CipherCtr As Integer = 0
        ' Characters build the current token until a '#' closes it, so text after the last '#' is
        ' never converted.
        For Each CipherLetter As Char In Cipher
            If CipherLetter <> "#" Then
                CipherTokens(CipherCtr) += CipherLetter
            Else
                CipherCtr += 1
                TokenCtr += 1
            End If
        Next
        Dim KeyScale As Double = 0.1 * TokenCtr
        Dim TokenWeight = TokenCtr

        Dim CipherTextAsciis(TokenCtr - 1) As Char
        For TokenCnt As Integer = 0 To TokenCtr - 1
            ' TokenWeight counts down, so the first token is multiplied by the token count and the
            ' last by 1, minus TokenKey × 0.1 × token count, rounded to Integer. With key 1 and
            ' the single token "1000001.1": 1000001.1 − 0.1 = 1000001, read as binary 65, which is
            ' 'A'.
            Dim CipherKey As Integer = CipherTokens(TokenCnt) * TokenWeight - TokenKey * KeyScale
            ' The rounded value must read as binary: a digit 2 to 9, a minus sign or a space
            ' abandons the whole string.
            If InStr(CipherKey, 2) Or InStr(CipherKey, "-") Or InStr(CipherKey, 3) Or InStr(CipherKey, 4) Or InStr(CipherKey, 5) Or InStr(CipherKey, 6) Or InStr(CipherKey, 7) Or InStr(CipherKey, 8) Or InStr(CipherKey, 9) Or InStr(CipherKey, " ") Then
                InvalidKey = True
                Return Nothing
            Else
                CipherTextAsciis(TokenCnt) = Chr(Bin_To_Dec(CipherKey))
            End If
            TokenWeight -= 1
        Next
        Dim Result As String = Nothing
        For i = 0 To CipherTextAsciis.Length - 1
            Result += CipherTextAsciis(i)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Each character code becomes its binary digits stored as an Integer ('A' → 1000001). The
    ''' first two values are summed, then half of every second value from index 2 is added. For "AB"
    ''' the key is 1000001 + 1000010 = 2000011. Empty Text fails on index 1, and overflow also
    ''' returns False, leaving TokenKey unchanged.
    ''' </summary>
    Public Function CreateKey(ByVal Text As String) As Boolean
        Dim Key As Integer = 0
        Dim StringArray(Text.Length) As Integer
        Dim ArrayCtr As Integer = 0
        For Each Letters As Char In Text
            StringArray(ArrayCtr) = Dec_To_Bin(Asc(Letters))
            ArrayCtr += 1
        Next
        Try
            For i As Integer = 0 To Text.Length
                If i = 0 Then
                    Key = StringArray(i) + StringArray(i + 1)
                    ' With Next this moves i to 2, since both first values are already in Key.
                    i += 1
                ElseIf i = Text.Length Then
                    ' Reached only when Text.Length is even; this trailing slot is never filled,
                    ' so it holds 0.
                    Key = Key - StringArray(i)
                Else
                    Key += (StringArray(i) / 4) * 2
                    i += 1
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        TokenKey = Key
        Return True
    End Function
End Module
