Imports System.IO

''' <summary>The modules' public calls, each on the cases its comment names.</summary>
Public Class ModuleCallTests
    Implements IDisposable

    ''' <summary>
    ''' No sign-in happens here. The test that needs the service object creates it itself with
    ''' CreateOrUpdateXPEAPIServiceObject.
    ''' </summary>
    Private ReadOnly env As New TestEnvironment

    Public Sub Dispose() Implements IDisposable.Dispose
        env.Dispose()
    End Sub

    <Fact>
    Public Sub ParseURL_FindsTheKeyAfterAnyDelimiterIgnoringCase()
        ' The key matches after '?', '&' or '/' regardless of case. A key that is absent, or not
        ' preceded by a delimiter as in "aid=5", gives an empty string.
        Assert.Equal("5", ParseURL("a?id=5&x=1", "id"))
        Assert.Equal("1", ParseURL("a?id=5&X=1", "x"))
        Assert.Equal("7", ParseURL("http://h/ID=7", "id"))
        Assert.Equal("", ParseURL("a?id=5", "x"))
        Assert.Equal("", ParseURL("aid=5", "id"))
    End Sub

    <Fact>
    Public Sub CreateSqlWhereLike_OrsTheFieldsAndAndsTheWords()
        ' Each space-separated word becomes one group that ORs every field, and the groups are
        ' ANDed together. Plain names are trimmed and bracketed while dotted names stay as given,
        ' and a quote is doubled. A trailing space adds an empty word that matches anything
        ' ('%%'). An empty search gives "".
        Assert.Equal("([first] LIKE '%ann%' OR u.last LIKE '%ann%') AND ([first] LIKE '%b%' OR u.last LIKE '%b%')",
                     CreateSqlWhereLike(New List(Of String) From {"first", "u.last"}, "ann b"))
        Assert.Equal("([n] LIKE '%o''k%')", CreateSqlWhereLike(New List(Of String) From {" n "}, "o'k"))
        Assert.Equal("([n] LIKE '%a%') AND ([n] LIKE '%%')", CreateSqlWhereLike(New List(Of String) From {"n"}, "a "))
        Assert.Equal("", CreateSqlWhereLike(New List(Of String) From {"n"}, ""))
    End Sub

    <Fact>
    Public Sub UtcNowForDBInsert_KeepsUtcTicksWithoutAKind()
        ' The result must hold UTC ticks, bounded by two UtcNow reads, but with Unspecified kind.
        Dim before = Date.UtcNow
        Dim d = UtcNowForDBInsert()
        Assert.Equal(DateTimeKind.Unspecified, d.Kind)
        Assert.InRange(d.Ticks, before.Ticks, Date.UtcNow.Ticks)
    End Sub

    <Fact>
    Public Sub RecentFilter_NamesAndTimesEachIndexWithADayFallback()
        Dim spans = {5, 15, 60, 240, 720, 1440, 10080}
        Dim names = {"5 Minutes", "15 Minutes", "1 Hour", "4 Hours", "12 Hours", "1 Day", "7 Days"}
        ' Indices 0 to 6 map to these names and minute spans. The tolerance is 0.02 minutes (1.2
        ' seconds) between the two Now reads. Index 7 names "Day", and index -1 falls back to 1440
        ' minutes, one day.
        For i = 0 To 6
            Assert.Equal(names(i), GetNameFromCboFilterIndex(i))
            Assert.InRange((Now - ConvertCboFilterIndexToDate(i)).TotalMinutes, spans(i) - 0.02, spans(i) + 0.02)
        Next
        Assert.Equal("Day", GetNameFromCboFilterIndex(7))
        Assert.InRange((Now - ConvertCboFilterIndexToDate(-1)).TotalMinutes, 1439.98, 1440.02)
    End Sub

    <Fact>
    Public Sub DeviceVersions_DropTagsAndCompareWithTheMinimum()
        Dim v As Version = Nothing
        ' Surrounding spaces are trimmed, and tags after '-' or '+' are dropped. Each rejected
        ' input sets v to Nothing: "3" has one part, "v3.7.28" has a prefix, "+1" is only a tag,
        ' and empty and Nothing fail too.
        Assert.True(TryParseDeviceVersion(" 3.7.28-beta+42 ", v))
        Assert.Equal(New Version(3, 7, 28), v)
        For Each bad In {"3", "v3.7.28", "", Nothing, "+1"}
            Assert.False(TryParseDeviceVersion(bad, v))
            Assert.Null(v)
        Next
        Assert.Equal("3.7.28", MinSupportedDeviceVersionString)
        Assert.True(IsDeviceVersionSupported("3.7.28-rc1"))
        Assert.True(IsDeviceVersionSupported("4.0"))
        Assert.False(IsDeviceVersionSupported("3.7.27.9"))
        Assert.False(IsDeviceVersionSupported("junk"))
    End Sub

    <Fact>
    Public Sub DefaultWiegand_ReadsWfIniBesideTheProgram()
        ' WF.INI is read from the program's base directory. A missing file gives "" and otherwise
        ' its contents are returned. Finally deletes it so later tests never see the file.
        Dim sPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WF.INI")
        File.Delete(sPath)
        Assert.Equal("", DEFAULT_WIEGAND())
        File.WriteAllText(sPath, "26-bit")
        Try
            Assert.Equal("26-bit", DEFAULT_WIEGAND())
        Finally
            File.Delete(sPath)
        End Try
    End Sub

    <Fact>
    Public Sub Handhelds_DoorsAndControlMessagesGoThroughTheService()
        Dim sErr As String = ""
        ' Before any service object exists, the lookup returns Nothing and the send returns False.
        Assert.Null(XPE_GetAllHandhelds(sErr))
        Assert.False(XPE_SendHandheldControlMessage(New List(Of Integer) From {1}, 3, 1, "x"))
        env.Sql("INSERT INTO readers (name, reader_type) VALUES ('HH-B', 'handheld'), ('Fixed', 'fixed'), ('HH-A', 'handheld')")
        env.Sql("INSERT INTO doors (name) VALUES ('Main'), ('Back')")
        CreateOrUpdateXPEAPIServiceObject("localhost", Nothing, False, "", False)

        ' Only readers of type 'handheld' are returned, and both handhelds and doors come back
        ' sorted by name.
        Assert.Equal({"HH-A", "HH-B"}, XPE_GetAllHandhelds(sErr).Select(Function(r) r.name).ToArray())
        Assert.Equal({"Back", "Main"}, XPE_GetAllDoors(sErr).Select(Function(d) d.name).ToArray())
        ' One row is written per reader id. The check reads both reader ids and the user id from
        ' the rows ordered by reader_id.
        Assert.True(XPE_SendHandheldControlMessage(New List(Of Integer) From {1, 3}, 3, 7, "Evacuate"))
        Dim rows = env.Sql("SELECT reader_id, control_message, user_id, message FROM handheld_control_messages ORDER BY reader_id").Rows
        Assert.Equal(2, rows.Count)
        Assert.Equal({1L, 3L, 7L}, {CLng(rows(0)(0)), CLng(rows(1)(0)), CLng(rows(1)(2))})
        Assert.Equal("Evacuate", rows(1)(3))

        ' Once the service points at another machine, the same calls fail again with Nothing and
        ' False.
        g_cXPEAPIService.SetServiceConnectionDetails("elsewhere.example", Nothing, False, "")
        Assert.Null(XPE_GetAllDoors(sErr))
        Assert.False(XPE_SendHandheldControlMessage(New List(Of Integer) From {1}, 3, 7, "x"))
    End Sub

    <Fact>
    Public Sub GlobalINI_RoundTripsAndKeepsItsLineRules()
        Dim sErr As String = ""
        Assert.True(CreateAndSaveGlobalINIIfNotExists(True, "Service,a,b" & vbCrLf & "Service,myhost" & vbCrLf & "cert-1" & vbCrLf, sErr))
        Assert.True(CreateAndSaveGlobalINIIfNotExists(False, "ignored", sErr))
        Dim ht = LoadGlobalINIValuesIntoHT(sErr)
        Assert.Equal("Service", ht("ConnectionType"))
        Assert.Equal("a,b", ht("ConnectionString"))
        Assert.Equal("myhost", ht("SynchronizerMachineName"))
        Assert.Equal("cert-1", ht("ServiceCertificateIdentity"))
        ' A folder argument ending in "/" that does not exist gives Nothing and an sErr message
        ' naming the path.
        Assert.Null(LoadGlobalINIValuesIntoHT(sErr, env.Folder & "/missing/"))
        Assert.StartsWith("INI File doesn't exist at path: ", sErr)

        ' The third line is read even when the second has no comma; a first line without one gives Nothing.
        Assert.True(CreateAndSaveGlobalINIIfNotExists(True, "Service,x" & vbCrLf & "nocomma" & vbCrLf & "cert-2", sErr))
        ht = LoadGlobalINIValuesIntoHT(sErr, env.Folder & "/")
        Assert.Null(ht("SynchronizerMachineName"))
        Assert.Equal("cert-2", ht("ServiceCertificateIdentity"))
        sErr = "unchanged"
        ' A single-line file without a comma also gives Nothing, but leaves sErr as it was.
        Assert.True(CreateAndSaveGlobalINIIfNotExists(True, "nocomma", sErr))
        Assert.Null(LoadGlobalINIValuesIntoHT(sErr))
        Assert.Equal("unchanged", sErr)
    End Sub
End Class
