Imports System.Data.SQLite

Namespace StreamProviders

    ''' <summary>
    ''' Reads the programme catalogues kept as local SQLite files, made from Catalogue.sql: a table
    ''' categories (name) and a table programs whose first eleven columns are, in order: id, name,
    ''' title, date, time, aired (UTC), duration in seconds, thumbnail, url, description, category.
    ''' </summary>
    Public NotInheritable Class WatStreamProvider

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The programmes of a category, newest first: index 0 is the selector's leading entry, all
        ''' programmes; index i the i-th category of the catalogue. Nothing when the file is missing.
        ''' </summary>
        Public Shared Function OpenCatalogCommand(catalog As String, categoryIndex As Integer) As SQLiteCommand
            Dim command As SQLiteCommand = OpenCommand(catalog, "SELECT id, name, title, date, time, aired, duration, thumbnail, url, description, category FROM programs WHERE @index = 0 OR category = (SELECT name FROM categories ORDER BY rowid LIMIT 1 OFFSET @index - 1) ORDER BY aired DESC")
            If command IsNot Nothing Then command.Parameters.AddWithValue("@index", categoryIndex)
            Return command
        End Function

        ''' <summary>
        ''' The category names of the catalogue, in catalogue order; Nothing when the file is missing.
        ''' </summary>
        Public Shared Function eld(catalog As String) As SQLiteCommand
            Return OpenCommand(catalog, "SELECT name FROM categories ORDER BY rowid")
        End Function

        Public Shared Function ProgressWorker(catalog As String) As SQLiteCommand
            Return eld(catalog)
        End Function

        ''' <summary>
        ''' The thumbnail address at the given size: a stored address holding format items gets the
        ''' width as {0} and the height as {1}; any other is kept as it is.
        ''' </summary>
        Public Shared Function GetThumbnailUrl(url As String, width As Integer, height As Integer) As String
            If String.IsNullOrEmpty(url) OrElse Not url.Contains("{0}") Then Return url
            Return String.Format(Globalization.CultureInfo.InvariantCulture, url, width, height)
        End Function

        ''' <summary>
        ''' A command on the catalogue file, read-only; the connection closes with the command.
        ''' </summary>
        Private Shared Function OpenCommand(catalog As String, sql As String) As SQLiteCommand
            If String.IsNullOrEmpty(catalog) OrElse Not IO.File.Exists(catalog) Then Return Nothing
            Dim connection As New SQLiteConnection(New SQLiteConnectionStringBuilder With {.DataSource = catalog, .ReadOnly = True, .FailIfMissing = True}.ConnectionString)
            connection.Open()
            Dim command As New SQLiteCommand(sql, connection)
            AddHandler command.Disposed, Sub() connection.Dispose()
            Return command
        End Function

    End Class

End Namespace
