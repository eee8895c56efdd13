''' <summary>
''' Keeps BaseStation objects in the order they were added and finds them either by list index or by
''' station address.
''' </summary>
Public Class Stations
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal station As BaseStation)
        Me.List.Add(station)
    End Sub

    Public Sub Remove(ByVal idx As Integer)
        ' An out-of-range index is ignored instead of raising an error.
        If idx > Count - 1 Or idx < 0 Then Return
        List.RemoveAt(idx)
    End Sub

    Default Public ReadOnly Property Item(ByVal idx As Integer) As BaseStation
        Get
            Return List.Item(idx)
        End Get
    End Property

    ''' <summary>
    ''' Linear scan that returns the first station whose Address matches, or Nothing if none does.
    ''' </summary>
    Public ReadOnly Property ItemFromAddress(ByVal address As Integer) As BaseStation
        Get
            For Each bs As BaseStation In List
                If bs.Address = address Then
                    Return bs
                End If
            Next
            Return Nothing
        End Get
    End Property
End Class
