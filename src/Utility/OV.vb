Namespace Utility
Public Class OV
    Private _ssApp As Db.SQLiteService
    Private _ssLang As Db.SQLiteService
    Private _langID As String

    ''' <summary>
    ''' ssLang may be left Nothing, but GetLangText reads from it, so that call needs a language
    ''' store.
    ''' </summary>
    Public Sub New(ByRef ssApp As Db.SQLiteService, Optional ByRef ssLang As Db.SQLiteService = Nothing, Optional ByVal langID As String = "")
        _ssApp = ssApp
        _ssLang = ssLang
        _langID = langID
    End Sub

    ''' <summary>
    ''' A non-empty langID overrides the default from the constructor, and single quotes are doubled
    ''' so values stay inside the SQL literals; an empty result falls back to the code itself, so a
    ''' missing translation shows the raw code.
    ''' </summary>
    Public Function GetLangText(ByVal code As String, Optional ByVal langID As String = "") As String
        'Multilingual support
        If code Is Nothing Then Return ""
        If "" = code Then Return ""
        Dim text As String = _ssLang.Retrieve1V("SELECT text FROM langtext WHERE '" & Replace(IIf(langID.Length < 1, _langID, langID).ToString, "'", "''") & "' = langid AND '" & code.Replace("'", "''") & "' = code")
        If "" = text Then Return code
        Return text
    End Function

    Public Function GetAppSetting(ByVal propertyName As String) As String
        'Get application settings.
        Return _ssApp.Retrieve1V("SELECT value FROM appsettings WHERE '" & Replace(propertyName, "'", "''") & "' = property")
    End Function

    ''' <summary>
    ''' Counts existing rows for the property first, updates them when any exist and inserts a new
    ''' row otherwise; quotes are doubled as in the lookups.
    ''' </summary>
    Public Sub SetAppSetting(ByVal propertyName As String, ByVal propertyValue As String)
        'Set application settings.
        If _ssApp.Count("appsettings", "property = '" & Replace(propertyName, "'", "''") & "'") > 0 Then
            _ssApp.Modify("UPDATE appsettings SET value = '" & propertyValue.Replace("'", "''") & "' WHERE '" & Replace(propertyName, "'", "''") & "' = property")
        Else
            _ssApp.Modify("INSERT INTO appsettings(property, value) SELECT '" & Replace(propertyName, "'", "''") & "', '" & propertyValue.Replace("'", "''") & "'")
        End If
    End Sub

End Class
End Namespace
