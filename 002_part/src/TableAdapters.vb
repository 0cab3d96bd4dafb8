Imports System.Configuration
Imports System.Data.SqlClient

Namespace DataSet1TableAdapters
    ''' <summary>
    ''' Fills DataSet1.DataTable1 with the newest raw readings and their node's units and range.
    ''' </summary>
    <System.ComponentModel.DataObject(True)>
    Public Class DataTable1TableAdapter
        <System.ComponentModel.DataObjectMethod(System.ComponentModel.DataObjectMethodType.Select, True)>
        Public Function GetData() As DataSet1.DataTable1DataTable
            ' Reuses the shared Fill with its own query: the 100 newest readings by Timestamp,
            ' each joined to its node's settings, so the inner join drops any reading whose NodeID
            ' has no NodeSettings row.
            Return ReadingsEUnits1TableAdapters.ReadingsTableAdapter.Fill(New DataSet1.DataTable1DataTable, "SELECT TOP 100 r.Timestamp, r.NodeID, r.Data AS data, n.Units, n.MinValue, n.MaxValue FROM Readings r INNER JOIN NodeSettings n ON n.NodeID = r.NodeID ORDER BY r.Timestamp DESC")
        End Function
    End Class
End Namespace

Namespace ReadingsEUnits1TableAdapters
    ''' <summary>
    ''' Fills ReadingsEUnits1.Readings with the newest readings in engineering units.
    ''' </summary>
    <System.ComponentModel.DataObject(True)>
    Public Class ReadingsTableAdapter
        <System.ComponentModel.DataObjectMethod(System.ComponentModel.DataObjectMethodType.Select, True)>
        Public Function GetData() As ReadingsEUnits1.ReadingsDataTable
            ' Fill matches result columns to the table's columns by name, and with the adapter's
            ' defaults a name the table lacks is added as a new column, so the alias decides which
            ' column receives the value.
            Return Fill(New ReadingsEUnits1.ReadingsDataTable, "SELECT TOP 100 Timestamp, NodeID, Reading AS EReading FROM Readings_EngValue ORDER BY Timestamp DESC")
        End Function

        Friend Shared Function Fill(Of T As DataTable)(ByVal table As T, ByVal sql As String) As T
            ' A connection-string name missing from configuration makes ConnectionStrings return
            ' Nothing, so this line throws before any query runs.
            Using adapter As New SqlDataAdapter(sql, ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString)
                adapter.Fill(table)
            End Using
            Return table
        End Function
    End Class
End Namespace
