Imports Practice2
Imports Xunit

''' <summary>
''' Race-mode calls through a decoder made by CreateDecoder in amRace mode, in FormMain.mDecoder,
''' after DBOpen (race2.db).
''' </summary>
Public Class RaceTests
    Inherits TempDirTest

    Private ReadOnly Decoder As CDecoder_Base
    ''' <summary>
    ''' The event built in the constructor; tests call ReLoad or FindByID after changing classes.
    ''' </summary>
    Private ReadOnly Ev As New CEvent

    Public Sub New()
        ' Settings are reset before lapMin is set, so no earlier test's settings remain.
        ResetSettings()
        Practice2.My.Settings.lapMin = 0
        Decoder = CreateDecoder(DecoderType.Mylaps, CDecoder_Base.AppModeType.amRace)
        FormMain.mDecoder = Decoder
        Decoder.DBOpen()
        ' A new id, then the round counts: 2 CP rounds, 1 QF and 1 final give the list CP 1, CP 2,
        ' QF 1, Final 1.
        Ev.EventID = Ev.GetNewEventId()
        Ev.EventName = "Cup"
        Ev.CPRaceCount = 2
        Ev.QFRaceCount = 1
        Ev.FinalRaceCount = 1
        Ev.Write()
        ' pTime is minutes for GT's endurance race and laps for F1's LAP race, as R4 shows: 5
        ' minutes and 3 laps.
        AddClass(1, "GT", CDecoder_Base.RaceModeType.Endurance, 5, 2, 1)
        AddClass(2, "F1", CDecoder_Base.RaceModeType.LAP, 3, 1, 3)
        ' Reloaded so ClassList holds the two classes just written.
        Ev.FindByID(Ev.EventID)
    End Sub

    Public Overrides Sub Dispose()
        ' The race is stopped before the serial port and the database are closed.
        Decoder.RaceStop()
        Decoder.SerialClose()
        Decoder.DBClose()
        MyBase.Dispose()
    End Sub

    Private Sub AddClass(pId As Integer, pName As String, pMode As CDecoder_Base.RaceModeType, pTime As Integer, pCPHeats As Integer, pFinalHeats As Integer)
        Dim c As New CRaceClass
        c.ID = pId : c.EventId = Ev.EventID : c.ClassName = pName
        c.CPRaceMode = pMode : c.CPRaceTime = pTime : c.CPHeatCount = pCPHeats : c.QFHeatCount = 1
        ' Every class gets 1 QF heat, and Final A gets twice the time.
        c.FinalRaceMode = pMode : c.FinalRaceTime = pTime : c.FinalRaceTimeA = pTime * 2 : c.FinalHeatCount = pFinalHeats
        c.Write()
    End Sub

    Private Function Entry(pClass As Integer, pTP As String, pName As String, pHeat As String, pCarNo As Integer) As Integer
        ' Returns the new entry's id; team "Team" and the other fixed arguments are the same for
        ' every entry here.
        Return Decoder.mDB_PassData.InsertEntry(Ev.EventID, pClass, pTP, pName, "", "Team", 1, pHeat, pCarNo, 1, "", 0, 1, "", 0)
    End Function

    Private Sub Pass(pTP As String, pTime As Long)
        ' Crossings go to the class, round and heat in Ev.RaceIdentify, so a test selects a heat
        ' with RaceIdentifySetFromCombo before passing.
        Decoder.SetPassData(Today.AddMilliseconds(pTime).ToString("yyyy-MM-dd HH:mm:ss.fff"), pTP, pTime, 10, 100,
                            Ev.EventID, Ev.RaceIdentify.ClassID, Ev.RaceIdentify.RoundCD, Ev.RaceIdentify.RoundNum, Ev.RaceIdentify.HeatName)
    End Sub

    <Fact>
    Public Sub R1_EventsWriteFindUpdateCopyDelete()
        Assert.Equal(New String() {"CP 1", "CP 2", "QF 1", "Final 1"}, Ev.CmbRoundList.ToArray)
        Assert.Equal(New String() {"1: GT", "2: F1"}, Ev.CmbClassList.ToArray)
        Ev.EventName = "Cup 2"
        Ev.Update()
        Ev.GetEventNameList()
        Assert.Equal("Cup 2", Ev.EventNameList(0).EventName)
        Dim original As Integer = Ev.EventID
        ' Copy then Write stores a new event named with " copy" added and carrying both classes;
        ' FindByID loads it, so Delete removes the copy and leaves the original.
        Ev.Copy()
        Ev.Write()
        Ev.FindByID(Ev.EventID)
        Assert.Equal("Cup 2 copy", Ev.EventName)
        Assert.Equal(2, Ev.ClassList.Count)
        Ev.Delete()
        Ev.GetEventNameList()
        Assert.Single(Ev.EventNameList)
        Assert.Equal(original, Ev.EventNameList(0).EventID)
    End Sub

    <Fact>
    Public Sub R2_ClassesUpdateOrderHeatCountsAndDelete()
        Dim gt As CRaceClass = Ev.ClassList(0)
        gt.ClassName = "GT300"
        ' Renamed in the database; ClassList shows it only after ReLoad.
        Decoder.mDB_PassData.UpdateClass(gt)
        ' Class ids in the new order: F1 (2) first, then GT (1).
        Ev.UpdateClassOrder(New List(Of Integer) From {2, 1})
        Ev.UpdateClassHeatCount(2, CDecoder_Base.RoundCdType.rcCP, 4)
        ' F1's CP heat count of 4 becomes its QF heat count too.
        Ev.CopyClassHeatCountFromCP(2)
        Ev.UpdateClassGridOrder(CDecoder_Base.RoundCdType.rcQF, 0)
        Ev.ReLoad()
        Assert.Equal("F1", Ev.ClassList(0).ClassName)
        Assert.Equal("GT300", Ev.ClassList(1).ClassName)
        Assert.Equal(4, Ev.ClassList(0).QFHeatCount)
        ' Deletes GT, class id 1.
        Decoder.mDB_PassData.DeleteClass(Ev.EventID, 1)
        Ev.ReLoad()
        Assert.Single(Ev.ClassList)
    End Sub

    <Fact>
    Public Sub R3_EntriesHeatsCarNumbersAndSuggestions()
        Dim tp As String = ""
        ' tp is passed empty and comes back filled: id 7 would give "E000007".
        Dim id As Integer = Decoder.mDB_PassData.InsertEntry(Ev.EventID, 1, tp, "Ann", "", "Red", 1, "Heat 1", 1, 1, "", 0, 1, "", 0)
        Assert.Equal("E" & id.ToString("000000"), tp)
        Entry(1, "200", "Ben", "Heat 1", 2)
        ' (0,0,0) selects GT's Heat 1 in the first round; the middle index picks the class and the
        ' last the heat, as the later calls show.
        Ev.RaceIdentifySetFromCombo(0, 0, 0)
        ' Car numbers are written for the selected heat before the start list is read by car
        ' number.
        Decoder.mDB_PassData.WriteCarNo(Ev.RaceIdentify)
        Dim start As DataTable = Decoder.mDB_UI_ReadOnly.SelectStartListByCarNo(Ev.EventID, 1, 0, 1, "Heat 1")
        Assert.Equal(2, start.Rows.Count)
        ' Renames TP 200 to 201 in class 1.
        Ev.ChangeTPN("200", "201", 1)
        Ev.RaceIdentifySetFromCombo(0, 0, 1)
        ' With Heat 2 selected, entry 201 moves there with car number 5, leaving Ann alone in Heat
        ' 1.
        Decoder.mDB_PassData.ChangeHeat(Ev.RaceIdentify, "201", 5)
        Assert.Single(Decoder.mDB_UI_ReadOnly.SelectStartListByCarNo(Ev.EventID, 1, 0, 1, "Heat 2").Rows)
        Assert.Equal("201", Decoder.mDB_UI_ReadOnly.SelectStartListByCarNo(Ev.EventID, 1, 0, 1, "Heat 2").Rows(0)("tp_no"))
        Ev.CopyEntryHeatFromCP(1)
        Dim driver As New CRaceDriver With {.ID = id, .EventID = Ev.EventID, .ClassID = 1, .TpNo = tp, .DriverName = "Anna", .CPHeat = "Heat 1", .CPCarNo = 1}
        Decoder.mDB_PassData.UpdateEntry(driver)
        ' The suggestion follows the updated name.
        Assert.Equal("Anna", Decoder.mDB_UI_ReadOnly.SuggestDrivers(tp, "", "", "").Rows(0)("driver_name"))
        Decoder.mDB_PassData.InsertSuggestHide(tp, "Anna", "", "")
        ' A hidden suggestion no longer comes back.
        Assert.Empty(Decoder.mDB_UI_ReadOnly.SuggestDrivers(tp, "", "", "").Rows)
        ' Renumbered: the order column sets the order.
        Dim ben As Integer = CInt(Ev.SelectEntriesTable(1).Select("tp_no = '201'")(0)("id"))
        ' Ben gets order 1 and Ann order 2, so Ben's row comes first.
        Ev.UpdateEntryOrderBatch(CDecoder_Base.RoundCdType.rcCP, New List(Of Integer) From {ben, id}, New List(Of Integer) From {1, 2})
        Dim ordered As New DataTable
        Ev.FillEntriesByOrderColumn(ordered, 1, CDecoder_Base.RoundCdType.rcCP)
        Assert.Equal(ben, CInt(ordered.Rows(0)("id")))
        ' Leaves Ben alone in class 1.
        Decoder.mDB_PassData.DeleteEntry(id)
        Assert.Single(Ev.SelectEntriesTable(1).Rows)
        ' A TP number already used in the event and class: the entry gets the generated number.
        Dim repeated As String = "201"
        Dim cy As Integer = Decoder.mDB_PassData.InsertEntry(Ev.EventID, 1, repeated, "Cy", "", "Red", 3, "Heat 1", 3, 1, "", 0, 1, "", 0)
        Assert.Equal("E" & cy.ToString("000000"), repeated)
        Assert.Equal("Cy", Ev.SelectEntriesTable(1).Select("tp_no = '" & repeated & "'")(0)("driver_name"))
    End Sub

    <Fact>
    Public Sub R4_EnduranceAndLapRacesReachTheGoal()
        Entry(1, "11", "Ann", "Heat 1", 1)
        Ev.RaceIdentifySetFromCombo(0, 0, 0)
        ' GT's CP heats are endurance races, and F1's are LAP races.
        Assert.Equal(CDecoder_Base.RaceModeType.Endurance, Ev.CurrentRaceMode)
        Assert.False(Decoder.mDB_PassData.IsRestart(Ev.RaceIdentify))
        Decoder.RaceStart(Ev)
        ' 5 minutes: laps of 100 s reach the goal on the third.
        Pass("11", 1000000) : Pass("11", 1100000) : Pass("11", 1200000) : Pass("11", 1300000) : Pass("11", 1400000)
        ' IsRestart is true once the heat has crossings stored, and false again after its header
        ' data is deleted.
        Assert.True(Decoder.mDB_PassData.IsRestart(Ev.RaceIdentify))
        Dim board As New DataTable
        Decoder.mDB_UI_ReadOnly.FillTimingBoardMain(board, Ev.EventID, 1, 0, 1, "Heat 1", 5, 4)
        ' Four laps of 100 s were run, but only 3 count, because 300 s reaches the 5-minute goal.
        Assert.Equal(3L, board.Rows(0)("Laps"))
        Decoder.mDB_PassData.DeleteHeaderData(Ev.RaceIdentify)
        Assert.False(Decoder.mDB_PassData.IsRestart(Ev.RaceIdentify))

        ' A 3-lap staggered race ends each car on its third lap.
        Ev.RaceIdentifySetFromCombo(0, 1, 0)
        Assert.Equal(CDecoder_Base.RaceModeType.LAP, Ev.CurrentRaceMode)
        Decoder.RaceStart(Ev)
        For i As Integer = 0 To 5
            ' An opening crossing, then five laps of 30 s, of which only 3 count.
            Pass("21", 2000000 + i * 30000)
        Next
        Decoder.mDB_UI_ReadOnly.FillTimingBoardMain(board, Ev.EventID, 2, 0, 1, "Heat 1", 3, 4)
        Assert.Equal(3L, board.Rows(0)("Laps"))

        ' RaceTPChk switches to the transponder check, used again at the end of the flag-start
        ' test.
        Decoder.RaceTPChk()
        Assert.Equal(CDecoder_Base.RaceStatusType.rsCheck, Decoder.RaceStatus)
    End Sub

    <Fact>
    Public Sub R5_ResultsSummaryAndPoints()
        ' Ann's laps are 30 s and 29 s, Ben's 31 s and 31 s; Ann's 29 s is the best and puts her
        ' first.
        Entry(1, "11", "Ann", "Heat 1", 1)
        Entry(1, "12", "Ben", "Heat 1", 2)
        Ev.RaceIdentifySetFromCombo(0, 0, 0)
        Decoder.RaceStart(Ev)
        Pass("11", 1000000) : Pass("11", 1030000) : Pass("11", 1059000)
        Pass("12", 1000000) : Pass("12", 1031000) : Pass("12", 1062000)
        Decoder.RaceStop()
        ' Closed and opened again, as a new start of the program does: the file takes writes.
        Decoder.DBClose()
        Decoder.DBOpen()
        ' The summary is built before the totals are read.
        Decoder.mDB_PassData.SummarizeResultBest(Ev.EventID, 1, 0)
        Dim result As DataTable = Decoder.mDB_UI_ReadOnly.SelectResultTotal(Ev.EventID, 1, 0, 0)
        Assert.Equal("11", result.Rows(0)("TpNo").ToString)
        Assert.Equal(29.0, CDbl(result.Rows(0)("Best Lap")))
        Assert.Equal("12", result.Rows(1)("TpNo").ToString)
        ' Secret mode leaves out a driver whose timing data is hidden.
        Decoder.mDB_PassData.InsertSuggestHide("12", "Ben", "", "Team")
        ' Only Ann is left once Ben's data is hidden.
        Assert.Equal("11", Decoder.mDB_UI_ReadOnly.SelectBestLapDrivers(Ev.EventID, "", True).Rows.Cast(Of DataRow).Single()("TPNum"))
        Dim point As New PointResult With {.EventID = Ev.EventID, .ClassID = 1, .RoundCd = 0, .TpN = "11"}
        ' Index 1 of Point and TotalPoint gets 10, and one row comes back for it.
        point.Point(1) = 10 : point.TotalPoint(1) = 10
        Decoder.mDB_PassData.InsertResultPointBatch(New List(Of PointResult) From {point})
        Assert.Single(Decoder.mDB_UI_ReadOnly.SelectResultPoint(Ev.EventID, 1, 0, 2, 0).Rows)
    End Sub

    <Fact>
    Public Sub R6_RunOrderFinalLayoutAndSchedule()
        ' CP heats follow class order: both GT heats, then F1's single heat.
        Dim cp As List(Of CRunSeqItem) = Ev.GetRunSequence(CDecoder_Base.RoundCdType.rcCP)
        Assert.Equal(New String() {"GT Heat 1", "GT Heat 2", "F1 Heat 1"}, cp.Select(Function(i) i.ClassName & " " & i.HeatName).ToArray)
        Dim final As List(Of CRunSeqItem) = Ev.GetFinalOrderLayout()
        ' GT's single final sits in column 1, and F1's three finals fill column 2 from Main C in
        ' row 1 down to Main A.
        Assert.Equal(New String() {"GT Main A 1/1", "F1 Main C 2/1", "F1 Main B 2/2", "F1 Main A 2/3"},
                     final.Select(Function(i) i.ClassName & " " & i.HeatName & " " & i.Col & "/" & i.Row).ToArray)
        ' Save a layout without F1's Main B: it goes into the rightmost column holding F1, below
        ' that column's lowest heat.
        final(0).Col = 2 : final(0).Row = 3
        final(3).Col = 1 : final(3).Row = 1
        ' final(2), F1 Main B, is left out; in the saved layout column 2, the rightmost holding F1
        ' (Main C), has its lowest heat, GT Main A, at row 3, so Main B goes to 2/4.
        Ev.SaveFinalOrder(New List(Of CRunSeqItem) From {final(0), final(1), final(3)})
        Dim layout As List(Of CRunSeqItem) = Ev.GetRunSequence(CDecoder_Base.RoundCdType.rcFinal)
        Assert.Equal(New String() {"F1 Main A 1/1", "F1 Main C 2/1", "GT Main A 2/3", "F1 Main B 2/4"},
                     layout.Select(Function(i) i.ClassName & " " & i.HeatName & " " & i.Col & "/" & i.Row).ToArray)

        ' Parallel lists of one item each, so one schedule row is written, with display name GT
        ' CP1 and time 09:00.
        Decoder.mDB_PassData.ReplaceSchedule(Ev.EventID, New List(Of Integer) From {0}, New List(Of Integer) From {0}, New List(Of Integer) From {1},
                                             New List(Of Integer) From {1}, New List(Of String) From {"Heat 1"}, New List(Of String) From {"GT CP1"},
                                             New List(Of Integer) From {5}, New List(Of String) From {"09:00"})
        ' Sets interchange_min to 3 for the event.
        Decoder.mDB_PassData.UpsertScheduleConf(Ev.EventID, 3, "fp")
        Assert.Equal("GT CP1", Decoder.mDB_UI_ReadOnly.SelectSchedule(Ev.EventID).Rows(0)("disp_name"))
        Assert.Equal(3L, Decoder.mDB_UI_ReadOnly.SelectScheduleConf(Ev.EventID).Rows(0)("interchange_min"))
    End Sub

    <Fact>
    Public Sub R4_FlagStartLapRaceAndTPCheckOnTheDecoder()
        ' The decoder connects to one end of the pty pair and the device answers on the other;
        ' both are disposed at the end of the Using.
        Using pty As New PtyPair(WorkDir), device As New DecoderDevice("serial", pty.B)
            Assert.True(Decoder.SerialConnect(pty.A))
            Dim f1 As CRaceClass = Ev.ClassList(1)
            ' F1's CP start is switched to a flag start and written before the heat is selected.
            f1.CPStartType = CDecoder_Base.StartModeType.smFlag
            Decoder.mDB_PassData.UpdateClass(f1)
            Ev.ReLoad()
            Entry(2, "21", "Cid", "Heat 1", 1)
            Entry(2, "22", "Dee", "Heat 1", 2)
            Ev.RaceIdentifySetFromCombo(0, 1, 0)
            Assert.Equal(CDecoder_Base.StartModeType.smFlag, Ev.CurrentStartMode)
            Decoder.RaceStart(Ev)
            ' The flag falls when the decoder's time reply arrives.
            WaitFor(Function() Decoder.StartTime <> Date.MinValue, 5)
            ' With the flag start every crossing is a lap, so car 21's third crossing gives it 3
            ' laps and finishes the race; the 300 ms pauses space the sends.
            For Each tp As String In {"21", "22", "21", "22", "21"}
                device.Send(tp)
                Threading.Thread.Sleep(300)
            Next
            Assert.True(WaitFor(Function() Decoder.RaceStatus = CDecoder_Base.RaceStatusType.rsFinish, 5))
            ' Once the leader has finished, the next car finishes at its next crossing.
            device.Send("22")
            Dim board As New DataTable
            Assert.True(WaitFor(Function()
                                    Decoder.mDB_UI_ReadOnly.FillTimingBoardMain(board, Ev.EventID, 2, 0, 1, "Heat 1", 3, 4)
                                    Return board.Rows.Count = 2 AndAlso CLng(board.Rows(1)("Laps")) = 3
                                End Function, 5))
            ' The leader also shows 3 laps.
            Assert.Equal(3L, board.Rows(0)("Laps"))

            Decoder.RaceTPChk()
            ' TP 23 has no entry, and during the check its crossing goes into TPCheckQ.
            device.Send("23")
            Assert.True(WaitFor(Function() Decoder.TPCheckQ.Count = 1, 5))
            Assert.Equal("23", Decoder.TPCheckQ.Peek().TransponderNumber)
        End Using
    End Sub
End Class
