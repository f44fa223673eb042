Imports TORTERIO.XMLStructure

''' <summary>Database access for the door signs' own table T_TS_LIEGZUWEISUNG (property assignments,
''' rkvids ';'-separated fmsProject ids) and for the change filter of the print dialog.</summary>
Public Class Dblayer

    ''' <summary>
    ''' Every row whose name equals oldName is renamed, so the property assignments follow the door
    ''' sign to its new name.
    ''' </summary>
    Public Shared Sub UpdateTuerschildname(ds As TORTERIODataSource, newName As String, oldName As String)
        ds.ExcecuteNonQuery("UPDATE T_TS_LIEGZUWEISUNG SET tuerschildname=@newName WHERE tuerschildname=@oldName",
                            ds.GetNewParameter("@newName", newName), ds.GetNewParameter("@oldName", oldName))
    End Sub

    Public Shared Sub DeleteLiegenschaftszuweisung(ds As TORTERIODataSource, tuerschildName As String)
        ds.ExcecuteNonQuery("DELETE FROM T_TS_LIEGZUWEISUNG WHERE tuerschildname=@name", ds.GetNewParameter("@name", tuerschildName))
    End Sub

    Public Shared Function GetLiegenschaftenZuTuerschildname(ds As TORTERIODataSource, tuerschildName As String) As List(Of String)
        Dim result As New List(Of String)
        Dim dt As DataTable = ds.RunQuery("SELECT rkvids FROM T_TS_LIEGZUWEISUNG WHERE tuerschildname=@name", ds.GetNewParameter("@name", tuerschildName))
        For Each dr As DataRow In dt.Rows
            ' The rkvids of each matching row are split on ';' with empty parts dropped, so
            ' "a;;b;" gives a and b. Entries from several rows are appended in order, and no rows
            ' give an empty list.
            result.AddRange(dr("rkvids").ToString.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))
        Next
        Return result
    End Function

    Public Shared Function InsertLiegenschaftszuweisungZuTuerschildname(ds As TORTERIODataSource, tuerschildName As String, rkvIds As String) As Boolean
        ' Deleting first makes the insert replace any earlier assignment for this name. The result
        ' is True when the insert affected at least one row.
        DeleteLiegenschaftszuweisung(ds, tuerschildName)
        Return ds.ExcecuteNonQuery("INSERT INTO T_TS_LIEGZUWEISUNG (tuerschildname, rkvids) VALUES (@name, @rkvids)",
                                   ds.GetNewParameter("@name", tuerschildName), ds.GetNewParameter("@rkvids", rkvIds)) > 0
    End Function

    ''' <summary>RKV_IDs of the rooms whose assigned persons changed (CHDAT) between the two days, in the
    ''' given ','-separated detail versions.</summary>
    Public Shared Function SelectChangedRooms(ds As TORTERIODataSource, von As Date, bis As Date, versionIds As String) As HashSet(Of String)
        ' The upper bound is midnight after bis and the query compares with <, so all of day bis
        ' counts. For example, von = bis = one day selects CHDAT from 00:00 that day up to, but
        ' not including, 00:00 the next.
        Dim params As New List(Of System.Data.Common.DbParameter) From {
            ds.GetNewParameter("@von", von.Date), ds.GetNewParameter("@bis", bis.Date.AddDays(1))}
        Dim names As New List(Of String)
        For Each v As String In versionIds.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            ' Each version id gets its own parameter, @v0, @v1 and so on, and the IN list is built
            ' from these names. CInt throws on an id that is not a number.
            names.Add("@v" & names.Count)
            params.Add(ds.GetNewParameter(names(names.Count - 1), CInt(v)))
        Next
        ' With no version ids the result is Nothing, not an empty set.
        If names.Count = 0 Then Return Nothing
        Dim dt As DataTable = ds.RunQuery("SELECT DISTINCT r.RKV_ID FROM T_FM_BELEGPERS_RAUM r" &
            " INNER JOIN T_FM_BELEGPERS p ON r.RAUMNR = p.RAUMNR AND r.VERSION_ID = p.VERSION_ID" &
            " WHERE r.VERSION_ID IN (" & String.Join(",", names) & ") AND p.CHDAT >= @von AND p.CHDAT < @bis", params.ToArray)
        Return New HashSet(Of String)(dt.Rows.Cast(Of DataRow).Select(Function(dr) dr("RKV_ID").ToString))
    End Function
End Class
