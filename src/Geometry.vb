''' <summary>
''' Typisiertes DataSet der Auswertung: je Fenster oder Türe das Segment auf der Aussengrenze mit
''' Richtung, Kategorie, Raum- und Fensterdaten.
''' </summary>
Public Class Geometry
    Inherits DataSet

    ''' <summary>
    ''' The table is created with the DataSet and registered by the constructor, so
    ''' Tables("Windows") and this property give the same object.
    ''' </summary>
    Public ReadOnly Property Windows As New WindowsDataTable

    ''' <summary>
    ''' The table keeps the name Windows inside the set, and it is written and read under that name
    ''' when the set is serialized.
    ''' </summary>
    Public Sub New()
        Tables.Add(Windows)
    End Sub

    ''' <summary>
    ''' This table creates WindowsRow instances because GetRowType and NewRowFromBuilder both name
    ''' that type. The Cast in GetEnumerator depends on this and would throw on any other row type.
    ''' </summary>
    Public Class WindowsDataTable
        Inherits DataTable
        Implements IEnumerable(Of WindowsRow)

        Public Sub New()
            MyBase.New("Windows")
            ' Spaltenreihenfolge wie in cmdRunCalc_Click und im Kopf von WriteData. Der Winkel ist Text,
            ' damit WriteData ihn deutsch formatiert ablegen kann.
            For Each name In {"RkvId", "Angle", "Angle_Text", "Length", "Height", "Vintage", "Design", "Category", "RkvIdRoom", "TSNR", "RBNR", "RoomType", "GewerkID", "GewerkLB"}
                ' GewerkID is the only Integer column; Angle, Length, Height and all the rest hold
                ' strings.
                Columns.Add(name, If(name = "GewerkID", GetType(Integer), GetType(String)))
            Next
        End Sub

        ''' <summary>
        ''' DataTable uses this type for its typed row arrays, so it has to agree with the row that
        ''' NewRowFromBuilder builds.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(WindowsRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New WindowsRow(builder)
        End Function

        ''' <summary>
        ''' For Each and LINQ over the table yield WindowsRow directly instead of DataRow.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of WindowsRow) Implements IEnumerable(Of WindowsRow).GetEnumerator
            Return Rows.Cast(Of WindowsRow)().GetEnumerator()
        End Function

        ''' <summary>
        ''' The non-generic enumerator hands back the typed one, so both ways of enumerating see the
        ''' same rows.
        ''' </summary>
        Private Function GetUntypedEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The properties give typed access to twelve of the fourteen columns. Angle and GewerkID can
    ''' only be reached through the row's indexer by column name.
    ''' </summary>
    Public Class WindowsRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property RkvId As String
            Get
                ' CStr of a DBNull value throws InvalidCastException. A new row holds DBNull in
                ' every column, so each getter works only after its column has been set.
                Return CStr(Me("RkvId"))
            End Get
            Set(value As String)
                Me("RkvId") = value
            End Set
        End Property

        Public Property Angle_Text As String
            Get
                Return CStr(Me("Angle_Text"))
            End Get
            Set(value As String)
                Me("Angle_Text") = value
            End Set
        End Property

        Public Property Length As String
            Get
                Return CStr(Me("Length"))
            End Get
            Set(value As String)
                Me("Length") = value
            End Set
        End Property

        Public Property Height As String
            Get
                Return CStr(Me("Height"))
            End Get
            Set(value As String)
                Me("Height") = value
            End Set
        End Property

        Public Property Vintage As String
            Get
                Return CStr(Me("Vintage"))
            End Get
            Set(value As String)
                Me("Vintage") = value
            End Set
        End Property

        Public Property Design As String
            Get
                Return CStr(Me("Design"))
            End Get
            Set(value As String)
                Me("Design") = value
            End Set
        End Property

        Public Property Category As String
            Get
                Return CStr(Me("Category"))
            End Get
            Set(value As String)
                Me("Category") = value
            End Set
        End Property

        Public Property RkvIdRoom As String
            Get
                Return CStr(Me("RkvIdRoom"))
            End Get
            Set(value As String)
                Me("RkvIdRoom") = value
            End Set
        End Property

        Public Property TSNR As String
            Get
                Return CStr(Me("TSNR"))
            End Get
            Set(value As String)
                Me("TSNR") = value
            End Set
        End Property

        Public Property RBNR As String
            Get
                Return CStr(Me("RBNR"))
            End Get
            Set(value As String)
                Me("RBNR") = value
            End Set
        End Property

        Public Property RoomType As String
            Get
                Return CStr(Me("RoomType"))
            End Get
            Set(value As String)
                Me("RoomType") = value
            End Set
        End Property

        Public Property GewerkLB As String
            Get
                Return CStr(Me("GewerkLB"))
            End Get
            Set(value As String)
                Me("GewerkLB") = value
            End Set
        End Property
    End Class
End Class
