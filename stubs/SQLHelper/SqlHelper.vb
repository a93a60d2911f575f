' Stand-in for the Data Access Application Block's SqlHelper (Microsoft.ApplicationBlocks.Data):
' just the one member that the program calls, run on a connection of its own.
Imports System.Data
Imports System.Data.SqlClient

Namespace Microsoft.ApplicationBlocks.Data

    Public NotInheritable Class SqlHelper

        Private Sub New()
        End Sub

        ' Runs commandText on a new connection to connectionString and returns the rows affected.
        Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String) As Integer
            Using connection As New SqlConnection(connectionString)
                connection.Open()
                Using command As New SqlCommand(commandText, connection)
                    command.CommandType = commandType
                    Return command.ExecuteNonQuery()
                End Using
            End Using
        End Function

    End Class

End Namespace
