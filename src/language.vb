' Looks up translated text in the "language" section of an INI file, where each key's value holds
' one translation per language, separated by semicolons. Init must run first: it stores the file
' path and a zero-based column index for the chosen language. getText then reads the key's value
' through the Win32 profile API and returns the field at that column, falling back to the key
' itself.
Option Strict Off
Option Explicit On
Friend Class language
    Private languageCode As Short
    Private languageName As String
    Private INIFile As String
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    Public Sub Init(ByRef filename As String, ByRef langName As String)
        Dim Col As String
        Dim langCount As Short
        Dim langIndex As Short

        ' Column 0 and "de" stay in effect when ColumnName is missing or langName is not found in
        ' it.
        languageCode = 0
        languageName = "de"
        INIFile = filename

        Col = getProperty("ColumnName")

        If Col <> "" Then
            If InStr(Col, langName) <> 0 Then
                languageName = langName
                langIndex = InStr(Col, langName)
                ' Counts the semicolons before the match, e.g. ColumnName "de;en;fr" with "fr":
                ' the match is at 7, two semicolons precede it, so languageCode = 2.
                For langCount = 1 To langIndex
                    If Mid(Col, langCount, 1) = ";" Then
                        languageCode = languageCode + 1
                    End If
                Next langCount
            End If
        End If

    End Sub

    Public Function getText(ByRef Text As String) As String
        Dim kSep As Short
        Dim Ins As Short
        Dim kLen As Short

        getText = getProperty(Text)

        If getText <> "" Then
            kSep = 0
            ' Moves kSep onto the semicolon just before the wanted column; for column 0 it stays
            ' 0.
            For Ins = 0 To languageCode - 1
                kSep = InStr(kSep + 1, getText, ";")
            Next Ins
            ' No further semicolon means the last column runs to the end, e.g. "Ja;Yes;Oui" at
            ' column 1: kSep = 3, kLen = 6, giving "Yes".
            kLen = InStr(kSep + 1, getText, ";") - 1
            If kLen = -1 Then
                kLen = Len(getText)
            End If

            getText = Mid(getText, kSep + 1, kLen - kSep)
            If getText = "" Then getText = Text
        Else
            getText = Text
        End If

    End Function

    Private Function getProperty(ByRef keyText As String) As String
        Dim Chars As Integer
        Dim Buffer As String
        Dim Length As Integer
        Dim RD() As String = Nothing

        Length = 2000
        Buffer = Space(Length)


        Chars = GetPrivateProfileString("language", keyText, "", Buffer, Length, INIFile)
        If Chars > 0 Then
            ' The API writes a Chr(0)-terminated value into the space-padded buffer, so the first
            ' Chr(0) field strips the padding.
            StringToList(Buffer, RD)
            getProperty = RD(1)
        Else
            getProperty = ""
        End If

    End Function

    Private Sub StringToList(ByRef Buffer As String, ByRef List1() As String)
        Dim c As Short
        Dim Field(0) As String

        c = SplitString(Buffer, Field)
        ReDim List1(c)
        For j As Short = 1 To c
            List1(j) = Field(j)
        Next j

    End Sub

    Private Function SplitString(ByRef Text As String, ByRef Field() As String) As Short
        Dim kSep As Short
        Dim tField As String
        Dim kPos As Short

        ReDim Field(0)
        Do
            ' Fields land in a 1-based array; scanning stops at the first empty field or when no
            ' Chr(0) remains.
            kSep = InStr(kPos + 1, Text, Chr(0))
            If kSep = 0 Then Exit Do
            tField = Mid(Text, kPos + 1, kSep - kPos - 1)
            If tField = "" Then Exit Do
            ReDim Preserve Field(UBound(Field) + 1)
            Field(UBound(Field)) = tField
            kPos = kSep
        Loop
        SplitString = UBound(Field)

    End Function
End Class
