' Finds language files beside the executable and loads one of them into the shared Item table.
' LoadLanguages stores the names it finds in LanguageGrpName, with the count in slot zero.
' LoadLanguageItems reads the named .par file and fills Item by numeric key.
Partial Public Class LanguagePack

    Shared Sub LoadLanguages()
        Dim FileName As String

        Dim ScanString As String
        Dim ScanFileName As String

        Dim indx As Short


        ScanFileName = "ftPrinterFace.Language."


        indx = 1

        For Each FileName In System.IO.Directory.GetFiles(Application.StartupPath)

            ' Strips the startup folder and its separator, leaving the bare file name.
            ScanString = Right(FileName, Len(FileName) - Len(Application.StartupPath) - 1)

            ' At most ten names fit; further language files are left out.
            If Left(ScanString, Len(ScanFileName)) = ScanFileName And indx <= UBound(LanguageGrpName) Then
                ' Drops the prefix and the last four characters, so
                ' ftPrinterFace.Language.English.par yields English.
                ScanString = (Mid(ScanString, Len(ScanFileName) + 1, Len(ScanString) - Len(ScanFileName) - 4))
                LanguageGrpName(indx) = ScanString
                LanguageGrpName(0) = indx
                indx += 1
            End If

        Next

    End Sub

    Shared Sub LoadLanguageItems(ByVal LanguageName As String)

        Dim ScanFileName As String = "ftPrinterFace.Language."
        Dim InpBuffer As String
        Dim Cnt As Short

        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(Application.StartupPath & "\" & ScanFileName & LanguageName & ".par")
        Try

            ' The first four lines are skipped as a header.
            For Cnt = 1 To 4
                InpBuffer = sr.ReadLine()
            Next

            ' Ends at the first empty line; at end of file ReadLine returns Nothing, whose Len is
            ' also zero.
            Do
                InpBuffer = sr.ReadLine
                If Len(InpBuffer) > 0 Then
                    ' The first five characters are converted to the index and the text after the
                    ' sixth is the value: 00012 Print sets Item(12) to Print.
                    Item(Left(InpBuffer, 5)) = Right(InpBuffer, Len(InpBuffer) - 6)
                End If
            Loop Until Len(InpBuffer) = 0

        Finally
            If (Not sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Sub


End Class
