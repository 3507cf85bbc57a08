' Stand-in for the host program's common library (namespace ISH): property values, the
' property service, its themed controls and folders. Only the members the plug-in calls.
Imports ISH.XMLStructure

Namespace ISH

    ''' <summary>
    ''' One published property of a plan element.
    ''' </summary>
    Public Class PropertyValue
        Public ReadOnly Name As String
        Public ReadOnly Value As String

        Public Sub New(name As String, value As String, displayName As String, category As String, description As String, typeName As String)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' Settings of the host program, read from the active project's Property entries.
    ''' </summary>
    Public Class PropertyService
        Public Shared Function [Get](Of T)(key As String, defaultValue As T) As T
            Dim value As String = Nothing
            If XMLProject.ActiveProject Is Nothing OrElse Not XMLProject.ActiveProject.Properties.TryGetValue(key, value) Then
                Return defaultValue
            End If
            Return CType(Convert.ChangeType(value, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
        End Function
    End Class

    Public Class ISH_DataGridView
        Inherits DataGridView
    End Class

    Public Class ISH_ListView
        Inherits ListView
    End Class

    Namespace ISH_Theming
        Public Class Theming
            Public Shared ReadOnly Property CurrentTheme As New Theme
        End Class

        Public Class Theme
            Public ReadOnly Property TextColor As Color = Color.Black
            Public ReadOnly Property AccentColor As Color = Color.SteelBlue
            Public ReadOnly Property InfoColor As Color = Color.LightYellow
        End Class
    End Namespace

    Namespace Utilites
        Public Class Info
            ''' <summary>
            ''' The user's documents folder.
            ''' </summary>
            Public Shared MyDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End Class
    End Namespace

End Namespace
