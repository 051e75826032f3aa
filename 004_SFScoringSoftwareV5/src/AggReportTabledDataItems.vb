Option Compare Text
Option Explicit On 
Option Strict On

''' <summary>
''' Typed collection of data items, kept in the order they were added.
''' </summary>
Public Class AggReportTabledDataItems
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal pAggReportTabledDataItem As AggReportTabledDataItem)

        'Purpose: adds a new data item to the collection
        'Inputs: pAggReportTabledDataItem - a new data item to add
        'Outputs: none

        Me.List.Add(pAggReportTabledDataItem)

    End Sub

    ''' <summary>
    ''' An index outside 0 to Count - 1 is ignored rather than raising an error.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)

        'Purpose: removes an existing item from the collection
        'Inputs: iIndex - the item of the collection to remove
        'Outputs: none

        If iIndex <= Me.Count - 1 And iIndex >= 0 Then

            Me.List.RemoveAt(iIndex)

        End If

    End Sub

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As AggReportTabledDataItem

        Get

            'Purpose: obtains a given data item based on its index number
            'Inputs: iindex - a specific item in the collection
            'Outputs: the requested data item
            Return DirectCast(Me.List.Item(iIndex), AggReportTabledDataItem)

        End Get

    End Property

    ''' <summary>
    ''' Returns the first band in list order whose inclusive range holds the age, so a band of 18 to
    ''' 24 takes both 18 and 24. When bands overlap, the earlier band wins. Returns Nothing if no
    ''' band matches.
    ''' </summary>
    Public Function GetAgeTabledDataItemByAge(ByVal Age As Integer) As AggReportTabledDataItem

        Dim _ToReturn As AggReportTabledDataItem = Nothing

        For Each _TabledDataItem As AggReportTabledDataItem In Me
            If _TabledDataItem.AgeStart <= Age And _TabledDataItem.AgeEnd >= Age Then
                _ToReturn = _TabledDataItem
                Exit For
            End If
        Next

        Return _ToReturn

    End Function

    Public Function GetAgeTabledDataItemByTimepoint(ByVal TimepointToFind As String) As AggReportTabledDataItem

        Dim _ToReturn As AggReportTabledDataItem = Nothing

        For Each _TabledDataItem As AggReportTabledDataItem In Me
            ' The match ignores case and leading or trailing spaces, so " t1 " finds "T1".
            If Trim(UCase(_TabledDataItem.Timepoint)) = Trim(UCase(TimepointToFind)) Then
                _ToReturn = _TabledDataItem
                Exit For
            End If
        Next

        Return _ToReturn

    End Function

End Class
