' Shared tables holding translated texts by index and found language names.
Partial Public Class LanguagePack

    Public Shared Item(500) As String
    Public Shared LanguageGrpName(10) As String

End Class
