' Stand-in for the host program's project structure: the active project with its settings
' (data sources, folders, rights, properties), read from an XML file, the data source that sends
' SQL to the database (PostgreSQL through Npgsql in place of the host's SQL Server) and the
' interface of element data providers.
Imports ISH.XMLStructure.XMLDocument
Imports Npgsql

Namespace ISH.XMLStructure

    Public Class ActiveProjectChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class XMLProject
        Private Shared m_Active As XMLProject
        Public Shared Event ActiveProjectChanged(sender As Object, e As ActiveProjectChangedEventArgs)

        Public ReadOnly DataSources As New Dictionary(Of String, ISHDataSource)
        Public ReadOnly Folders As New Dictionary(Of String, String)
        Public ReadOnly Properties As New Dictionary(Of String, String)
        ''' <summary>
        ''' Rights by name, or by name and project as "name|project": read, write.
        ''' </summary>
        Public ReadOnly Rights As New Dictionary(Of String, Boolean())
        ''' <summary>
        ''' The plan the host opens first.
        ''' </summary>
        Public StartPlan As String

        Public Shared Property ActiveProject As XMLProject
            Get
                Return m_Active
            End Get
            Set(value As XMLProject)
                m_Active = value
                RaiseEvent ActiveProjectChanged(Nothing, New ActiveProjectChangedEventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Reads the project settings; relative paths are taken from the file's folder.
        ''' </summary>
        Public Shared Function Load(path As String) As XMLProject
            Dim root As XElement = XDocument.Load(path).Root
            Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
            Dim p As New XMLProject With {.StartPlan = IO.Path.Combine(dir, root.<Plan>.@Path)}
            For Each e In root.<DataSource>
                p.DataSources(e.@Name) = New ISHDataSource(e.@ConnectionString)
            Next
            For Each e In root.<Folder>
                p.Folders(e.@Name) = IO.Path.Combine(dir, e.@Path)
            Next
            For Each e In root.<Property>
                p.Properties(e.@Key) = e.@Value
            Next
            For Each e In root.<Right>
                p.Rights(e.@Name & If(e.@Project Is Nothing, "", "|" & e.@Project)) = {CBool(e.@Read), CBool(e.@Write)}
            Next
            Return p
        End Function

        Public Function GetDataSource(name As String) As ISHDataSource
            Return If(DataSources.ContainsKey(name), DataSources(name), Nothing)
        End Function
    End Class

    ''' <summary>
    ''' Sends SQL to the database. Values given after the SQL are bound to @p0, @p1, ...
    ''' </summary>
    Public Class ISHDataSource
        Private ReadOnly m_ConnectionString As String

        Public Sub New(connectionString As String)
            m_ConnectionString = connectionString
        End Sub

        Public Function RunQuery(sql As String, ParamArray values As Object()) As DataTable
            Using con As New NpgsqlConnection(m_ConnectionString), cmd As NpgsqlCommand = Command(con, sql, values), reader As NpgsqlDataReader = cmd.ExecuteReader()
                Dim dt As New DataTable
                For i As Integer = 0 To reader.FieldCount - 1
                    dt.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
                Next
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    dt.Rows.Add(row)
                End While
                Return dt
            End Using
        End Function

        Public Function ExcecuteNonQuery(sql As String, ParamArray values As Object()) As Integer
            Using con As New NpgsqlConnection(m_ConnectionString), cmd As NpgsqlCommand = Command(con, sql, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' The first row of the result, or Nothing.
        ''' </summary>
        Public Function GetFirstRow(sql As String, ParamArray values As Object()) As DataRow
            Dim dt As DataTable = RunQuery(sql, values)
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Private Shared Function Command(con As NpgsqlConnection, sql As String, values As Object()) As NpgsqlCommand
            con.Open()
            Dim cmd As New NpgsqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function
    End Class

    ''' <summary>
    ''' A plug-in part that publishes data for the elements of a plan.
    ''' </summary>
    Public Interface IElementsDataProvider
        ReadOnly Property Name As String
        ReadOnly Property ProvidedName As String
        ReadOnly Property ProvidedName2 As String
        ReadOnly Property ProvidedName3 As String
        ReadOnly Property SupportsPublishDataByData As Boolean
        ReadOnly Property SupportsPublishDataByDoc As Boolean
        ReadOnly Property SupportsPulishAll As Boolean
        ReadOnly Property SupportsQuery As Boolean
        Function PublishAll(Doc As XMLDoc) As Integer
        Function PublishData(Doc As XMLDoc) As Integer
        Function PublishData(data As IList) As Integer
        Function QueryData(Doc As XMLDoc) As Object
    End Interface

End Namespace
