' Keeps the in-memory list of ProjectBenchmark objects for one project and writes single
' benchmarks to and from the ProjectBenchmarks table. Load replaces the list with the rows for a
' given ProjectID read through DBGeneral. Create, Delete and DeleteAll work on the database
' through the connection helpers and oCurrentProject and never add to or remove from the list, so
' the list reflects the database only as of the last Load.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.Data.SqlServerCe
Imports System.Text
Public Class ProjectBenchmarks
    Inherits CollectionBase

    Private gProjectID As System.Guid
    Private bLoaded As Boolean = False
    Private bLoadErrorEncountered As Boolean = False
    Private sLoadErrorMessage As String = String.Empty

    Public Sub Load(ByVal projectID As System.Guid, ByVal DataSource As String)
        'Loads the ProjectBenchmarks collection with all ProjectBenchmark objects related to the current Project

        Dim sSQL As String
        Dim oTbl As DataTable
        Dim oRow As DataRow
        Dim oProjectBenchmark As ProjectBenchmark
        Dim sLoadError As String = String.Empty
        Dim dbGeneralObj As New DBGeneral
        Dim oSQLError As SqlCeError

        ' The list is emptied and the status reset before the query, so after a failed query the
        ' collection is empty and LoadErrorEncountered is True.
        gProjectID = projectID
        List.Clear()
        bLoaded = False
        bLoadErrorEncountered = False
        sLoadErrorMessage = String.Empty
        ' Guid.ToString gives the 36-character hyphenated form, matching CONVERT(nvarchar(36),
        ' ProjectID) on the database side.
        sSQL = "SELECT * FROM ProjectBenchmarks WHERE CONVERT(nvarchar(36), ProjectID) = '" & projectID.ToString & "'"


        oTbl = dbGeneralObj.getDBRecords(sSQL, DataSource)
        If dbGeneralObj.SQLStatus = DBGeneral.Status.Failure Then
            bLoadErrorEncountered = True
            For Each oSQLError In dbGeneralObj.SQLErrors
                sLoadError = sLoadError & oSQLError.Message & vbNewLine
            Next
            sLoadErrorMessage = sLoadError
        Else
            ' Zero rows leaves an empty list with Loaded False and no error flag.
            If oTbl.Rows.Count > 0 Then
                For Each oRow In oTbl.Rows
                    oProjectBenchmark = New ProjectBenchmark
                    With oProjectBenchmark
                        .ProjectBenchmarkID = CType(IIf(oRow.IsNull("ProjectBenchmarkID"), Guid.Empty, oRow("ProjectBenchmarkID")), Guid)
                        .ProjectID = CType(IIf(oRow.IsNull("ProjectID"), Guid.Empty, oRow("ProjectID")), Guid)
                        ' A null BenchmarkID becomes 0 here, unlike Project.Load, which uses
                        ' Integer.MinValue for missing IDs.
                        .BenchmarkID = CType(IIf(oRow.IsNull("BenchmarkID"), 0, oRow("BenchmarkID")), Integer)
                        .Benchmark = CType(IIf(oRow.IsNull("Benchmark"), String.Empty, oRow("Benchmark")), String)
                    End With
                    Add(oProjectBenchmark)
                Next
                bLoaded = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Inserts only a benchmark whose ProjectBenchmarkID is still Guid.Empty and returns True on
    ''' success. Any other object is skipped, and the function ends with its default result, False,
    ''' without touching the database.
    ''' </summary>
    Public Function Create(ByVal oProjectBenchmark As ProjectBenchmark) As Boolean
        Dim cmd As SqlCeCommand

        If oProjectBenchmark.ProjectBenchmarkID = Guid.Empty Then
            ' Writes go to oCurrentProject.ProjectPath, not to the DataSource given to Load.
            OpenConnection(oCurrentProject.ProjectPath)
            cmd = NewCommand()

            cmd.CommandText = "INSERT INTO ProjectBenchmarks(ProjectBenchmarkID, ProjectID, BenchmarkID, Benchmark) VALUES (@ProjectBenchmarkID, @ProjectID, @BenchmarkID, @Benchmark)"
            cmd.Parameters.Add("@ProjectBenchmarkID", System.Data.SqlDbType.UniqueIdentifier)
            cmd.Parameters.Add("@ProjectID", System.Data.SqlDbType.UniqueIdentifier)
            cmd.Parameters.Add("@BenchmarkID", System.Data.SqlDbType.Int)
            cmd.Parameters.Add("@Benchmark", System.Data.SqlDbType.NVarChar)
            ' A fresh Guid becomes the row key, but it is not copied back into oProjectBenchmark,
            ' whose ProjectBenchmarkID stays Guid.Empty.
            cmd.Parameters("@ProjectBenchmarkID").Value = System.Guid.NewGuid
            cmd.Parameters("@ProjectID").Value = oProjectBenchmark.ProjectID
            cmd.Parameters("@BenchmarkID").Value = oProjectBenchmark.BenchmarkID
            cmd.Parameters("@Benchmark").Value = oProjectBenchmark.Benchmark

            Try
                Dim set_id_scope As Integer = cmd.ExecuteNonQuery
                cmd.Dispose()
                cmd = Nothing
            Catch
                Return False
            Finally
                CloseConnection()
            End Try

            Return True
        Else

        End If
    End Function
    ''' <summary>
    ''' Removes every row for oCurrentProject.ProjectID with the given BenchmarkID, so rows are
    ''' matched on project and benchmark, not on ProjectBenchmarkID. Deleting zero rows still
    ''' returns True.
    ''' </summary>
    Public Function Delete(ByVal benchmarkID As Integer) As Boolean
        Dim cmd As SqlCeCommand

        OpenConnection(oCurrentProject.ProjectPath)
        cmd = NewCommand()

        cmd.CommandText = "DELETE ProjectBenchmarks WHERE ProjectID = @ProjectID AND BenchmarkID = @BenchmarkID"
        cmd.Parameters.Add("@ProjectID", System.Data.SqlDbType.UniqueIdentifier)
        cmd.Parameters.Add("@BenchmarkID", System.Data.SqlDbType.Int)
        cmd.Parameters("@ProjectID").Value = oCurrentProject.ProjectID
        cmd.Parameters("@BenchmarkID").Value = benchmarkID

        Try
            Dim set_id_scope As Integer = cmd.ExecuteNonQuery
            cmd.Dispose()
            cmd = Nothing
        Catch
            Delete = False
            Exit Function
        Finally
            CloseConnection()
        End Try

        Delete = True

    End Function

    ''' <summary>
    ''' Calls Delete for each item in order and stops at the first failure, leaving rows deleted
    ''' before it deleted. Delete leaves the list unchanged, so the loop visits every item.
    ''' </summary>
    Public Function DeleteAll() As Boolean
        Dim oProjectBenchmark As ProjectBenchmark
        For Each oProjectBenchmark In Me
            If Delete(oProjectBenchmark.BenchmarkID) = False Then
                'An error occurred deleting an item so report back with a failure
                Return False
            End If
        Next

        'If everything was deleted successfully then report back true
        Return True

    End Function

    Public Sub Add(ByVal oProjectBenchmark As ProjectBenchmark)
        List.Add(oProjectBenchmark)
    End Sub
    ''' <summary>
    ''' An index outside 0 to Count - 1 is ignored without error, whereas Item throws for one.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        ' Check to see if there is an item at the supplied index.
        If ((iIndex <= Count - 1) And (iIndex >= 0)) Then
            List.RemoveAt(iIndex)
        End If
    End Sub

    ''' <summary>
    ''' Joins the Benchmark texts in list order with a comma and space, e.g. items A, B and C give
    ''' A, B, C; an empty list gives an empty string. TrimEnd only strips trailing white space from
    ''' the last text.
    ''' </summary>
    Public Function GetDelimetedBenchmarkList() As String
        Dim iCount As Integer = 0
        Dim projectBenchmark As ProjectBenchmark
        Dim sbBenchmarkList As New StringBuilder

        For Each projectBenchmark In Me
            sbBenchmarkList.Append(projectBenchmark.Benchmark)
            iCount = iCount + 1
            If Not iCount = Me.Count Then sbBenchmarkList.Append(", ")
        Next

        Return sbBenchmarkList.ToString.TrimEnd

    End Function
    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As ProjectBenchmark
        Get
            ' The appropriate item is retrieved from the List object and
            ' explicitly cast to the ProjectBenchmark type, then returned to the 
            ' caller.
            Return CType(List.Item(iIndex), ProjectBenchmark)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first item whose BenchmarkID matches, or Nothing if none does or the list is
    ''' empty; the object created on the next line is replaced by the loop variable and never
    ''' returned.
    ''' </summary>
    Public ReadOnly Property ItemById(ByVal BenchmakrID As Integer) As ProjectBenchmark
        Get
            ' The item with the supplied BenchmarkID is looked up in the List object
            ' and returned to the caller, or Nothing if it is not found.
            Dim bFound As Boolean = False
            Dim oBenchmark As New ProjectBenchmark
            For Each oBenchmark In List
                If oBenchmark.BenchmarkID = BenchmakrID Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound = True Then Return oBenchmark Else Return Nothing
        End Get
    End Property

    Public Property ProjectID() As System.Guid
        Get
            Return gProjectID
        End Get
        Set(ByVal Value As System.Guid)
            gProjectID = Value
        End Set
    End Property

End Class
