''' <summary>
''' Holds one race event in memory and links its round, class and heat combo lists to per-race
''' settings. FindByID clears the object, reads the event row and its class rows through the
''' read-only database object on FormMain.mDecoder, then rebuilds the round and class combo lists;
''' Update, Write, Delete and Copy send changes back through the write object.
''' RaceIdentifySetFromCombo reads the chosen round text from CmbRoundList and picks a class by its
''' index in ClassList. It then fills CmbHeatList and copies that class's settings for the round
''' into the Current* fields and the race number. GetRunSequence and GetFinalOrderLayout expand each
''' class's heat counts into an ordered run list, and the final one is merged with a column/row
''' layout that SaveFinalOrder stores per event. Most remaining methods pass straight through to the
''' database objects with the loaded EventID filled in, so an event has to be loaded before they are
''' called.
''' </summary>
Public Class CEvent
    ''' <summary>
    ''' Filled only by GetEventNameList with the id, name and first date of each event row; FindByID
    ''' and ClearEvent leave it as it is.
    ''' </summary>
    Public EventNameList As New List(Of EventInfoBasic)
    ''' <summary>
    ''' 0 means no event is loaded; ClearEvent resets it to 0, and most pass-through methods send it
    ''' to the database as the event key.
    ''' </summary>
    Public EventID As Integer = 0
    Public EventName As String = ""
    Public Firstdate As Date = Today
    ''' <summary>
    ''' Not read by SetCmbList and not reset by ClearEvent, so after ClearEvent it keeps the last
    ''' loaded value.
    ''' </summary>
    Public EventDates As Integer = 1
    ''' <summary>
    ''' The three round counts drive SetCmbList, which makes one combo entry per round: CP 0, QF 2
    ''' and Final 1 give "QF 1", "QF 2", "Final 1".
    ''' </summary>
    Public CPRaceCount As Integer = 0
    Public QFRaceCount As Integer = 2
    Public FinalRaceCount As Integer = 1
    ''' <summary>
    ''' The position of a class in this list is the class index used by the class combo, the run
    ''' orders and the race number, so its order matters.
    ''' </summary>
    Public ClassList As New List(Of CRaceClass)

    ''' <summary>
    ''' The entries must keep the forms "CP n", "QF n" and "Final n", because
    ''' RaceIdentifySetFromCombo and ComboIndexToRoundCdAndNum read them back by their first two
    ''' characters and by Substring(3) or Substring(6).
    ''' </summary>
    Public CmbRoundList As New List(Of String)
    Public CmbClassList As New List(Of String)
    ''' <summary>
    ''' Rebuilt only in RaceIdentifySetFromCombo when a class is chosen; ClearEvent empties it.
    ''' </summary>
    Public CmbHeatList As New List(Of String)

    ''' <summary>
    ''' Filled in by RaceIdentifySetFromCombo from the current combo selection and exposed through
    ''' RaceIdentify.
    ''' </summary>
    Private _raceIdentify As New CRaceIdentify
    ''' <summary>
    ''' These tables live as long as the object; the Update*DriverList methods fill them and the
    ''' matching properties expose them.
    ''' </summary>
    Private _dataTableDriverList As New DataTable
    Private _dataTableCPDriverList As New DataTable
    Private _dataTableQFDriverList As New DataTable
    Private _dataTableFinalDriverList As New DataTable

    ''' <summary>
    ''' These settings are set only by RaceIdentifySetFromCombo, from the selected class and round.
    ''' </summary>
    Private _currentRaceMode As CDecoder_Base.RaceModeType
    Private _currentStartMode As CDecoder_Base.StartModeType
    Private _currentRaceType As CRaceClass.RaceType
    Private _currentRaceTime As Integer
    Private _currentRaceLap As Integer
    Private _currentRaceCount As Integer
    Private _currentGridOrder As CRaceClass.GridOrder
    Private _currentRaceNum As Integer

    Public ReadOnly Property RaceIdentify() As CRaceIdentify
        Get
            Return _raceIdentify
        End Get
    End Property

    Public ReadOnly Property CurrentRaceMode() As CDecoder_Base.RaceModeType
        Get
            Return _currentRaceMode
        End Get
    End Property

    Public ReadOnly Property CurrentStartMode() As CDecoder_Base.StartModeType
        Get
            Return _currentStartMode
        End Get
    End Property

    Public ReadOnly Property CurrentRaceType() As CRaceClass.RaceType
        Get
            Return _currentRaceType
        End Get
    End Property

    Public ReadOnly Property CurrentRaceTime() As Integer
        Get
            Return _currentRaceTime
        End Get
    End Property

    Public ReadOnly Property CurrentRaceLap() As Integer
        Get
            Return _currentRaceLap
        End Get
    End Property

    Public ReadOnly Property CurrentRaceCount() As Integer
        Get
            Return _currentRaceCount
        End Get
    End Property

    ''' <summary>
    ''' The GridOrder enum value is returned widened to Integer.
    ''' </summary>
    Public ReadOnly Property CurrentGridOrder() As Integer
        Get
            Return _currentGridOrder
        End Get
    End Property

    Public ReadOnly Property RaceNum() As Integer
        Get
            Return _currentRaceNum
        End Get
    End Property


    ''' <summary>
    ''' ClearEvent must run first because GetClassInfo only appends to ClassList, so a reload would
    ''' otherwise duplicate classes. SetCmbList runs last because it reads the counts and classes
    ''' just loaded. If no event row matches, EventID still becomes pId while name and counts stay
    ''' at their cleared values.
    ''' </summary>
    Public Sub FindByID(ByVal pId As Integer)
        ClearEvent()

        EventID = pId
        GetEventInfo(pId)
        GetClassInfo(pId)
        SetCmbList()
    End Sub

    ''' <summary>
    ''' Re-reads everything from the database, dropping any in-memory edits that were not written.
    ''' </summary>
    Public Sub ReLoad()
        FindByID(EventID)
    End Sub

    Public Function GetNewEventId() As Integer
        Return FormMain.mDecoder.mDB_PassData.GetNextId("EventId")
    End Function

    ''' <summary>
    ''' The classes are written at once under the new id. The renamed event itself stays in memory
    ''' until Write or Update is called. For example, "Open" becomes "Open copy" with today's date.
    ''' </summary>
    Public Sub Copy()
        EventID = GetNewEventId()
        EventName = EventName & " copy"
        Firstdate = Today

        For i As Integer = 0 To ClassList.Count - 1
            ClassList(i).EventId = EventID
            ClassList(i).Write()
        Next
    End Sub

    ''' <summary>
    ''' The date is sent as text in yyyy/MM/dd form, and "/" in a .NET format string becomes the
    ''' current culture's date separator. The round combo is rebuilt because the counts may have
    ''' changed.
    ''' </summary>
    Public Sub Update()

        FormMain.mDecoder.mDB_PassData.UpdateEvent(
            EventID, EventName, Firstdate.ToString("yyyy/MM/dd"), EventDates,
            CPRaceCount, QFRaceCount, FinalRaceCount)

        SetCmbList()
    End Sub

    ''' <summary>
    ''' Inserts under the current EventID, so a new event needs its id from GetNewEventId before
    ''' this call.
    ''' </summary>
    Public Sub Write()

        FormMain.mDecoder.mDB_PassData.InsertEvent(
            EventID, EventName, Firstdate.ToString("yyyy/MM/dd"), EventDates,
            CPRaceCount, QFRaceCount, FinalRaceCount)

        SetCmbList()
    End Sub

    ''' <summary>
    ''' The delete is logical in the database; afterwards the object is empty with EventID 0.
    ''' </summary>
    Public Sub Delete()
        FormMain.mDecoder.mDB_PassData.DeleteEventLogical(EventID)

        ClearEvent()
    End Sub

    ''' <summary>
    ''' Fields are taken only when exactly one row comes back; with zero rows they keep their
    ''' current values. The first_date text is converted to Date by implicit late-bound conversion.
    ''' </summary>
    Private Sub GetEventInfo(ByVal pEventId As Integer)

        Dim dt As DataTable = FormMain.mDecoder.mDB_UI_ReadOnly.SelectEvent(pEventId)
        If dt.Rows.Count = 1 Then
            EventName = dt.Rows(0).Item("event_name")
            Firstdate = dt.Rows(0).Item("first_date").ToString
            EventDates = dt.Rows(0).Item("event_dates")
            CPRaceCount = dt.Rows(0).Item("cp_count")
            QFRaceCount = dt.Rows(0).Item("qf_count")
            FinalRaceCount = dt.Rows(0).Item("final_count")
        End If
        dt.Dispose()
    End Sub


    ''' <summary>
    ''' Appends one CRaceClass per row in the order SelectClasses returns them, and that order
    ''' becomes each class's index everywhere else. Each column value is converted implicitly to the
    ''' property's type.
    ''' </summary>
    Private Sub GetClassInfo(ByVal pEventId As Integer)

        Dim dt As DataTable = FormMain.mDecoder.mDB_UI_ReadOnly.SelectClasses(pEventId)

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim RaceClass As New CRaceClass
            RaceClass.ID = dt.Rows(i).Item("id")
            RaceClass.EventId = pEventId
            RaceClass.ClassName = dt.Rows(i).Item("class_name").ToString
            RaceClass.CPRaceMode = dt.Rows(i).Item("cp_race_mode")
            RaceClass.CPRaceTime = dt.Rows(i).Item("cp_race_time")
            RaceClass.CPRaceType = dt.Rows(i).Item("cp_race_type")
            RaceClass.CPStartType = dt.Rows(i).Item("cp_start_type")
            RaceClass.CPHeatMaxSize = dt.Rows(i).Item("cp_heat_max_size")
            RaceClass.CPHeatCount = dt.Rows(i).Item("cp_heat_count")
            RaceClass.CPGridOrder = dt.Rows(i).Item("cp_grid_order")
            RaceClass.CPPointNumber = dt.Rows(i).Item("cp_point_num")
            RaceClass.QFRaceMode = dt.Rows(i).Item("qf_race_mode")
            RaceClass.QFRaceTime = dt.Rows(i).Item("qf_race_time")
            RaceClass.QFRaceType = dt.Rows(i).Item("qf_race_type")
            RaceClass.QFStartType = dt.Rows(i).Item("qf_start_type")
            RaceClass.QFHeatMaxSize = dt.Rows(i).Item("qf_heat_max_size")
            RaceClass.QFHeatCount = dt.Rows(i).Item("qf_heat_count")
            RaceClass.QFGridOrder = dt.Rows(i).Item("qf_grid_order")
            RaceClass.QFPointNumber = dt.Rows(i).Item("qf_point_num")
            RaceClass.FinalRaceMode = dt.Rows(i).Item("final_race_mode")
            RaceClass.FinalRaceTime = dt.Rows(i).Item("final_race_time")
            RaceClass.FinalRaceType = dt.Rows(i).Item("final_race_type")
            RaceClass.FinalRaceTimeA = dt.Rows(i).Item("final_race_time_a")
            RaceClass.FinalStartType = dt.Rows(i).Item("final_start_type")
            RaceClass.FinalHeatMaxSize = dt.Rows(i).Item("final_heat_max_size")
            RaceClass.FinalHeatMaxSizeA = dt.Rows(i).Item("final_heat_max_size_a")
            RaceClass.FinalHeatCount = dt.Rows(i).Item("final_heat_count")
            RaceClass.FinalGridOrder = dt.Rows(i).Item("final_grid_order")
            RaceClass.FinalPointNumber = dt.Rows(i).Item("final_point_num")
            ClassList.Add(RaceClass)
        Next

        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Rounds are listed CP, then QF, then Final, each numbered from 1. CmbHeatList is not touched
    ''' here.
    ''' </summary>
    Private Sub SetCmbList()
        CmbRoundList.Clear()
        For i As Integer = 1 To CPRaceCount
            CmbRoundList.Add("CP " & i.ToString)
        Next
        For i As Integer = 1 To QFRaceCount
            CmbRoundList.Add("QF " & i.ToString)
        Next
        For i As Integer = 1 To FinalRaceCount
            CmbRoundList.Add("Final " & i.ToString)
        Next

        CmbClassList.Clear()
        For i As Integer = 0 To ClassList.Count - 1
            ' Class labels are numbered from 1: a class named "Open" at index 0 becomes "1: Open".
            CmbClassList.Add((i + 1).ToString & ": " & ClassList(i).ClassName)
        Next
    End Sub

    Public Function AddClassInfo() As Integer

        Return 0
    End Function

    ''' <summary>
    ''' EventDates and EventNameList are left unchanged.
    ''' </summary>
    Private Sub ClearEvent()
        EventID = 0
        EventName = ""
        Firstdate = Today
        CPRaceCount = 0
        QFRaceCount = 0
        FinalRaceCount = 0
        CmbRoundList.Clear()
        CmbClassList.Clear()
        CmbHeatList.Clear()

        ClassList.Clear()
    End Sub

    'イベント修正時、コンボボックスに設定するリスト
    Public Sub GetEventNameList()

        ' The list is rebuilt from scratch on each call, one entry per returned event row.
        Dim dt As DataTable = FormMain.mDecoder.mDB_UI_ReadOnly.SelectEventsAll

        With EventNameList
            .Clear()
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim EventInfo As New EventInfoBasic
                EventInfo.EventID = dt.Rows(i).Item("id")
                EventInfo.EventName = dt.Rows(i).Item("event_name").ToString
                EventInfo.EventFirstDate = dt.Rows(i).Item("first_date").ToString
                .Add(EventInfo)
            Next
        End With

        dt.Dispose()
    End Sub

    '決勝を除くコース出走順を取得する
    Public Function GetRunSequence(pRoundCd As CDecoder_Base.RoundCdType) As List(Of CRunSeqItem)

        ' Finals are handed to GetFinalOrderLayout. For CP and QF, classes run in ClassList order,
        ' each with its heats "Heat 1" to "Heat n", and Col and Row are left unset. With CP heat
        ' counts 2 and 1 for classes X and Y, the result is X Heat 1, X Heat 2, Y Heat 1. Any
        ' other round code gives each class zero heats.
        If pRoundCd = CDecoder_Base.RoundCdType.rcFinal Then
            Return GetFinalOrderLayout()
        End If

        Dim retList As New List(Of CRunSeqItem)
        For i As Integer = 0 To ClassList.Count - 1

            Dim heatCount As Integer = 0
            Select Case pRoundCd
                Case CDecoder_Base.RoundCdType.rcCP
                    heatCount = ClassList(i).CPHeatCount
                Case CDecoder_Base.RoundCdType.rcQF
                    heatCount = ClassList(i).QFHeatCount
            End Select

            For j As Integer = 0 To heatCount - 1
                Dim runSeq As New CRunSeqItem
                runSeq.ClassID = ClassList(i).ID
                runSeq.ClassName = ClassList(i).ClassName
                runSeq.HeatName = "Heat " & (j + 1).ToString
                retList.Add(runSeq)
            Next
        Next

        Return retList
    End Function


    ''' <summary>
    ''' Builds a default grid with one column per class, in ClassList order, and one row per main.
    ''' It then overlays any layout stored for the event, places heats that have no stored position,
    ''' and returns the items sorted by column, row and build order.
    ''' </summary>
    Public Function GetFinalOrderLayout() As List(Of CRunSeqItem)

        Dim retList As New List(Of CRunSeqItem)

        For i As Integer = 0 To ClassList.Count - 1
            Dim heatCount As Integer = ClassList(i).FinalHeatCount
            For j As Integer = 0 To heatCount - 1
                Dim runSeq As New CRunSeqItem
                runSeq.ClassID = ClassList(i).ID
                runSeq.ClassName = ClassList(i).ClassName
                ' The letters run backwards so that the A main comes last in a column. With
                ' heatCount 3, j 0 gives Chr(2 + 65) = "C", so rows 1 to 3 are Main C, Main B and
                ' Main A.
                runSeq.HeatName = "Main " & Chr(heatCount - 1 - j + Asc("A"))
                runSeq.Col = i + 1
                runSeq.Row = j + 1
                retList.Add(runSeq)
            Next
        Next

        ' The stored layout is keyed by class id and heat name, as written by SaveFinalOrder.
        Dim dt As DataTable = FormMain.mDecoder.mDB_UI_ReadOnly.SelectFinalOrder(EventID)

        If 0 < dt.Rows.Count Then
            ' DB に保存されたデータがある場合
            Dim cacheCol As New Dictionary(Of String, Integer)
            Dim cacheRow As New Dictionary(Of String, Integer)

            For i As Integer = 0 To dt.Rows.Count - 1
                ' The key format "classId|heatName", such as "12|Main A", must match the one built
                ' in the loop below. If a key repeats, the later row wins. Stored rows with no
                ' matching generated heat, for example after a heat count was lowered, are
                ' ignored.
                Dim key As String = dt.Rows(i)("class_id").ToString & "|" & dt.Rows(i)("heat").ToString
                cacheCol(key) = dt.Rows(i)("col")
                cacheRow(key) = dt.Rows(i)("row")
            Next

            Dim reLayoutList As New List(Of CRunSeqItem)
            Dim insertModels As New List(Of CRunSeqItem)

            ' Heats found in the store take their stored position and go first; the others wait in
            ' insertModels and are placed after all stored ones.
            For Each item As CRunSeqItem In retList
                Dim key As String = item.ClassID.ToString & "|" & item.HeatName
                If cacheCol.ContainsKey(key) Then
                    item.Col = cacheCol(key)
                    item.Row = cacheRow(key)
                    reLayoutList.Add(item)
                Else
                    insertModels.Add(item)
                End If
            Next

            ' A new heat goes to the rightmost column that already holds its class. If the class
            ' has no placed heat, it goes to a new column right of all others. It is then placed
            ' one row below the lowest row in that column. Placed heats join reLayoutList, so two
            ' new mains of an unplaced class both land in the new column: for example column 4 row
            ' 1, then column 4 row 2.
            For Each insertModel As CRunSeqItem In insertModels
                Dim maxCol As Integer = 0
                For Each reItems As CRunSeqItem In reLayoutList
                    If reItems.ClassID = insertModel.ClassID AndAlso
                        maxCol < reItems.Col Then
                        maxCol = reItems.Col
                    End If
                Next

                ' maxCol still 0 means the class has no placed heat; with reLayoutList empty the
                ' result is column 1.
                If maxCol = 0 Then
                    For Each reItems As CRunSeqItem In reLayoutList
                        If maxCol < reItems.Col Then
                            maxCol = reItems.Col
                        End If
                    Next
                    maxCol += 1
                End If


                Dim maxRow As Integer = 0
                For Each reItems As CRunSeqItem In reLayoutList
                    If reItems.Col = maxCol AndAlso
                        maxRow < reItems.Row Then
                        maxRow = reItems.Row
                    End If
                Next

                insertModel.Col = maxCol
                insertModel.Row = maxRow + 1
                reLayoutList.Add(insertModel)
            Next

            ' Stored heats come first and new ones follow in this list, and that order is the
            ' final tie-break in the sort below.
            retList = reLayoutList
        End If

        dt.Dispose()

        ' List.Sort is not stable, so each item's position in retList is kept as a last sort key.
        ' Items sharing a column and row then keep their build order.
        Dim indexMap As New Dictionary(Of CRunSeqItem, Integer)
        For i As Integer = 0 To retList.Count - 1
            indexMap(retList(i)) = i
        Next

        Dim sortedList As New List(Of CRunSeqItem)(retList)
        sortedList.Sort(Function(a, b)
                            If a.Col <> b.Col Then
                                Return a.Col.CompareTo(b.Col)
                            End If
                            If a.Row <> b.Row Then
                                Return a.Row.CompareTo(b.Row)
                            End If
                            Return indexMap(a).CompareTo(indexMap(b))
                        End Function)

        Return sortedList
    End Function

    ''' <summary>
    ''' The four lists are parallel: the same index describes the same item. HeatName must stay in
    ''' the generated form so the class id and heat key matches again when GetFinalOrderLayout
    ''' reloads the layout.
    ''' </summary>
    Public Sub SaveFinalOrder(pItems As List(Of CRunSeqItem))
        Dim classIds As New List(Of Integer)
        Dim heats As New List(Of String)
        Dim cols As New List(Of Integer)
        Dim rows As New List(Of Integer)

        For Each item As CRunSeqItem In pItems
            classIds.Add(item.ClassID)
            heats.Add(item.HeatName)
            cols.Add(item.Col)
            rows.Add(item.Row)
        Next

        FormMain.mDecoder.mDB_PassData.ReplaceFinalOrder(EventID, classIds, heats, cols, rows)
    End Sub

    ''' <summary>
    ''' The class ids are passed in the order the caller wants the classes sorted for the loaded
    ''' event.
    ''' </summary>
    Public Sub UpdateClassOrder(pClassIds As List(Of Integer))
        FormMain.mDecoder.mDB_PassData.UpdateClassSortOrder(EventID, pClassIds)
    End Sub

    ''' <summary>
    ''' pRoundIndex must be a valid index into CmbRoundList, because it is used without a range
    ''' check. The class and heat indexes come from the class and heat combos. The method sets
    ''' _raceIdentify, refreshes CmbHeatList, copies the class's settings for the round into the
    ''' Current* fields, and computes the race number.
    ''' </summary>
    Public Sub RaceIdentifySetFromCombo(pRoundIndex As Integer, pClassIndex As Integer, pHeatIndex As Integer)


        With _raceIdentify

            .EventID = EventID

            ' The round code comes from the first two characters ("Fi" for Final) and the number
            ' from the text after "CP " or "QF " (index 3) or "Final " (index 6). For example, "QF
            ' 2" gives RoundNum 2 and RoundName "QF 2".
            Select Case CmbRoundList(pRoundIndex).Substring(0, 2)
                Case "CP"
                    .RoundCD = CDecoder_Base.RoundCdType.rcCP
                    .RoundNum = CmbRoundList(pRoundIndex).Substring(3)
                    .RoundName = "CP " & .RoundNum.ToString
                Case "QF"
                    .RoundCD = CDecoder_Base.RoundCdType.rcQF
                    .RoundNum = CmbRoundList(pRoundIndex).Substring(3)
                    .RoundName = "QF " & .RoundNum.ToString
                Case "Fi"
                    .RoundCD = CDecoder_Base.RoundCdType.rcFinal
                    .RoundNum = CmbRoundList(pRoundIndex).Substring(6)
                    .RoundName = "Final " & .RoundNum.ToString
            End Select

            ' With no valid class, the identity carries ClassID 0 and an empty class name.
            If (0 <= pClassIndex AndAlso pClassIndex < ClassList.Count) Then
                .ClassID = ClassList(pClassIndex).ID
                .ClassName = ClassList(pClassIndex).ClassName
            Else
                .ClassID = 0
                .ClassName = ""
            End If

            '---------------------------------
            ' コンボボックスに選択されたHEATを設定する
            ' コンボボックスを画面に設定してから、選択されたHEATをコンボボックスに設定する
            '----------------------------------

            If pClassIndex > -1 And ClassList.Count > 0 Then

                ' The heat list is rebuilt only when a class is chosen. Otherwise CmbHeatList
                ' keeps its previous contents, and the heat name below is taken from those.
                Dim heatCount As Integer = 0
                Select Case CmbRoundList(pRoundIndex).Substring(0, 2)
                    Case "CP"
                        heatCount = ClassList(pClassIndex).CPHeatCount
                    Case "QF"
                        heatCount = ClassList(pClassIndex).QFHeatCount
                    Case "Fi"
                        heatCount = ClassList(pClassIndex).FinalHeatCount
                End Select

                CmbHeatList.Clear()
                For i As Integer = 0 To heatCount - 1
                    If CmbRoundList(pRoundIndex).Substring(0, 2) = "Fi" Then
                        ' Final mains are listed highest letter first, with the same names as
                        ' GetFinalOrderLayout: three mains give Main C, Main B, Main A.
                        CmbHeatList.Add("Main " & Chr(heatCount - 1 - i + Asc("A")))
                    Else
                        CmbHeatList.Add("Heat " & (i + 1).ToString)
                    End If
                Next

            End If

            ' A heat index past the end of the list falls back to the first heat: index 3 with two
            ' heats gives CmbHeatList(0).
            If pHeatIndex > -1 And CmbHeatList.Count > 0 Then
                If CmbHeatList.Count > pHeatIndex Then
                    .HeatName = CmbHeatList(pHeatIndex)
                Else
                    .HeatName = CmbHeatList(0)
                End If
            Else
                .HeatName = ""
            End If


        End With


        If pClassIndex > -1 And ClassList.Count > 0 Then

            Select Case _raceIdentify.RoundCD
                Case CDecoder_Base.RoundCdType.rcCP
                    _currentRaceMode = ClassList(pClassIndex).CPRaceMode
                    _currentStartMode = ClassList(pClassIndex).CPStartType
                    _currentRaceTime = ClassList(pClassIndex).CPRaceTime
                    _currentRaceLap = ClassList(pClassIndex).CPRaceTime
                    _currentRaceType = ClassList(pClassIndex).CPRaceType
                    _currentRaceCount = CPRaceCount
                    _currentGridOrder = ClassList(pClassIndex).QFGridOrder

                Case CDecoder_Base.RoundCdType.rcQF
                    _currentRaceMode = ClassList(pClassIndex).QFRaceMode
                    _currentStartMode = ClassList(pClassIndex).QFStartType
                    _currentRaceTime = ClassList(pClassIndex).QFRaceTime
                    _currentRaceLap = ClassList(pClassIndex).QFRaceTime
                    _currentRaceType = ClassList(pClassIndex).QFRaceType
                    _currentRaceCount = QFRaceCount
                    _currentGridOrder = ClassList(pClassIndex).FinalGridOrder

                Case CDecoder_Base.RoundCdType.rcFinal
                    _currentRaceMode = ClassList(pClassIndex).FinalRaceMode
                    _currentStartMode = ClassList(pClassIndex).FinalStartType
                    ' "Main " is five characters, so Substring(5) is the main's letter. Only "Main
                    ' A" uses the A-main time, and the length check keeps an empty heat name away
                    ' from Substring.
                    If _raceIdentify.HeatName.Length > 0 AndAlso _raceIdentify.HeatName.Substring(5) = "A" Then
                        _currentRaceTime = ClassList(pClassIndex).FinalRaceTimeA
                        _currentRaceLap = ClassList(pClassIndex).FinalRaceTimeA

                    Else
                        _currentRaceTime = ClassList(pClassIndex).FinalRaceTime
                        _currentRaceLap = ClassList(pClassIndex).FinalRaceTime
                    End If
                    _currentRaceType = ClassList(pClassIndex).FinalRaceType
                    _currentRaceCount = FinalRaceCount
                    ' Finals always take their grid from the final points, whatever the class's
                    ' own setting is.
                    _currentGridOrder = CRaceClass.GridOrder.FinalPoint
            End Select
        Else
            ' With no class chosen, only mode, start and time are reset; race type, race count and
            ' grid order keep their values from the previous selection.
            _currentRaceMode = CDecoder_Base.RaceModeType.Endurance
            _currentStartMode = CDecoder_Base.StartModeType.smStagger
            _currentRaceTime = 0
            _currentRaceLap = 0
        End If


        ' レース番号の計算
        Dim headCount As Integer = 0

        ' The race number is the total heat count of all earlier classes in the same round plus
        ' the 1-based heat index. CP heat counts of 2 and 3, class index 1 and heat index 0 give 2
        ' + 1 = 3. In finals, heat index 0 is the highest main because the list is reversed.
        For i As Integer = 0 To pClassIndex - 1
            Select Case _raceIdentify.RoundCD
                Case CDecoder_Base.RoundCdType.rcCP
                    headCount += ClassList(i).CPHeatCount
                Case CDecoder_Base.RoundCdType.rcQF
                    headCount += ClassList(i).QFHeatCount
                Case CDecoder_Base.RoundCdType.rcFinal
                    headCount += ClassList(i).FinalHeatCount
            End Select
        Next
        headCount += pHeatIndex + 1
        _currentRaceNum = headCount
    End Sub
    ''' <summary>
    ''' Any index outside ClassList gives class id 0.
    ''' </summary>
    Public Sub ComboIndexToClassId(pItemIndex As Integer, ByRef pClassID As Integer)

        If 0 <= pItemIndex AndAlso pItemIndex < ClassList.Count Then
            pClassID = ClassList(pItemIndex).ID
        Else
            pClassID = 0
        End If
    End Sub


    ''' <summary>
    ''' A negative index gives CP round 1. The number is taken from the text the same way as in
    ''' RaceIdentifySetFromCombo, converted from string to Integer. An unknown prefix leaves both
    ''' ByRef values as they were passed.
    ''' </summary>
    Public Sub ComboIndexToRoundCdAndNum(pItemIndex As Integer, ByRef pRoundCd As CDecoder_Base.RoundCdType, ByRef pRoundNum As Integer)
        If 0 <= pItemIndex Then
            Select Case CmbRoundList(pItemIndex).Substring(0, 2)
                Case "CP"
                    pRoundCd = CDecoder_Base.RoundCdType.rcCP
                    pRoundNum = CmbRoundList(pItemIndex).Substring(3)
                Case "QF"
                    pRoundCd = CDecoder_Base.RoundCdType.rcQF
                    pRoundNum = CmbRoundList(pItemIndex).Substring(3)
                Case "Fi"
                    pRoundCd = CDecoder_Base.RoundCdType.rcFinal
                    pRoundNum = CmbRoundList(pItemIndex).Substring(6)
            End Select
        Else
            pRoundCd = CDecoder_Base.RoundCdType.rcCP
            pRoundNum = 1
        End If
    End Sub

    ''' <summary>
    ''' Both indexes only have to be non-negative here; a negative one gives BestLap.
    ''' </summary>
    Public Sub ComboIndexToRaceType(pClassIndex As Integer, pRoundIndex As Integer, ByRef pRaceType As CRaceClass.RaceType)

        If 0 <= pClassIndex And 0 <= pRoundIndex Then

            Select Case CmbRoundList(pRoundIndex).Substring(0, 2)
                Case "CP"
                    pRaceType = ClassList(pClassIndex).CPRaceType
                Case "QF"
                    pRaceType = ClassList(pClassIndex).QFRaceType
                Case "Fi"
                    pRaceType = ClassList(pClassIndex).FinalRaceType
            End Select
        Else
            pRaceType = CRaceClass.RaceType.BestLap
        End If
    End Sub

    ''' <summary>
    ''' Same lookup by round code instead of combo text; a round code other than the three cases
    ''' leaves pRaceType unchanged.
    ''' </summary>
    Public Sub GetRaceType(pClassIndex As Integer, pRoundCD As CDecoder_Base.RoundCdType, ByRef pRaceType As CRaceClass.RaceType)
        If 0 <= pClassIndex Then

            Select Case pRoundCD
                Case CDecoder_Base.RoundCdType.rcCP
                    pRaceType = ClassList(pClassIndex).CPRaceType
                Case CDecoder_Base.RoundCdType.rcQF
                    pRaceType = ClassList(pClassIndex).QFRaceType
                Case CDecoder_Base.RoundCdType.rcFinal
                    pRaceType = ClassList(pClassIndex).FinalRaceType
            End Select
        Else
            pRaceType = CRaceClass.RaceType.BestLap
        End If

    End Sub

    ''' <summary>
    ''' Has no As clause, so it returns Object holding an Integer. The result is 0 when there are no
    ''' classes or no id is above 0.
    ''' </summary>
    Public Function GetMaxClassID()

        Dim maxID As Integer = 0
        For i As Integer = 0 To ClassList.Count - 1
            If maxID < ClassList(i).ID Then
                maxID = ClassList(i).ID
            End If
        Next
        GetMaxClassID = maxID


    End Function

    Public ReadOnly Property DataTableDriverList() As DataTable
        Get
            Return _dataTableDriverList
        End Get
    End Property

    ''' <summary>
    ''' Uses the event id passed in, not the loaded EventID; the other Update*DriverList methods do
    ''' the same.
    ''' </summary>
    Public Sub UpdateDriverList(pEventId As Integer, pClassId As Integer)
        FormMain.mDecoder.mDB_UI_ReadOnly.FillEntriesByNameOrder(_dataTableDriverList, pEventId, pClassId)
    End Sub

    Public ReadOnly Property DataTableCPDriverList() As DataTable
        Get
            Return _dataTableCPDriverList
        End Get
    End Property

    Public Sub UpdateCPDriverList(pEventId As Integer, pClassId As Integer)
        FormMain.mDecoder.mDB_UI_ReadOnly.FillEntriesByHeatOrder(_dataTableCPDriverList, pEventId, pClassId, CDecoder_Base.RoundCdType.rcCP)
    End Sub

    Public ReadOnly Property DataTableQFDriverList() As DataTable
        Get
            Return _dataTableQFDriverList
        End Get
    End Property

    Public Sub UpdateQFDriverList(pEventId As Integer, pClassId As Integer)
        FormMain.mDecoder.mDB_UI_ReadOnly.FillEntriesByHeatOrder(_dataTableQFDriverList, pEventId, pClassId, CDecoder_Base.RoundCdType.rcQF)
    End Sub

    Public ReadOnly Property DataTableFinalDriverList() As DataTable
        Get
            Return _dataTableFinalDriverList
        End Get
    End Property

    Public Sub UpdateFinalDriverList(pEventId As Integer, pClassId As Integer)
        FormMain.mDecoder.mDB_UI_ReadOnly.FillEntriesByHeatOrder(_dataTableFinalDriverList, pEventId, pClassId, CDecoder_Base.RoundCdType.rcFinal)
    End Sub

    ''' <summary>
    ''' Both shortcuts read FormMain.mDecoder on each access, so they always use the objects it
    ''' currently holds.
    ''' </summary>
    Private ReadOnly Property DbRead() As CDatabaseRead
        Get
            Return FormMain.mDecoder.mDB_UI_ReadOnly
        End Get
    End Property

    Private ReadOnly Property DbWrite() As CDatabaseWrite
        Get
            Return FormMain.mDecoder.mDB_PassData
        End Get
    End Property

    ''' <summary>
    ''' Unlike GetClassInfo, this hands the selected table to the caller, who then owns it and its
    ''' disposal.
    ''' </summary>
    Public Function GetClassesTable() As DataTable
        Return DbRead.SelectClasses(EventID)
    End Function

    Public Function GetClassNameById(pClassId As Integer) As String
        Return DbRead.GetClassName(EventID, pClassId)
    End Function

    ''' <summary>
    ''' The Fill* wrappers fill a table owned by the caller, scoped to the loaded EventID.
    ''' </summary>
    Public Sub FillHeatNames(pDataTable As DataTable, pClassId As Integer, pRoundCd As CDecoder_Base.RoundCdType, Optional pPlainOrder As Boolean = False)
        DbRead.FillEntryHeatNames(pDataTable, EventID, pClassId, pRoundCd, pPlainOrder)
    End Sub

    Public Sub FillEntriesByHeat(pDataTable As DataTable, pClassId As Integer, pRoundCd As CDecoder_Base.RoundCdType, pHeatName As String)
        DbRead.FillEntriesByHeat(pDataTable, EventID, pClassId, pRoundCd, pHeatName)
    End Sub

    Public Sub FillEntriesByNameOrder(pDataTable As DataTable, pClassId As Integer)
        DbRead.FillEntriesByNameOrder(pDataTable, EventID, pClassId)
    End Sub

    Public Sub FillEntriesByOrderColumn(pDataTable As DataTable, pClassId As Integer, pRoundCd As CDecoder_Base.RoundCdType)
        DbRead.FillEntriesByOrderColumn(pDataTable, EventID, pClassId, pRoundCd)
    End Sub

    Public Function SelectEntriesTable(pClassId As Integer) As DataTable
        Return DbRead.SelectEntries(EventID, pClassId)
    End Function

    Public Function SelectEntryOrderRanking(pClassId As Integer, pSrcRoundCd As Integer, pKind As Integer) As DataTable
        Return DbRead.SelectEntryOrderRanking(EventID, pClassId, pSrcRoundCd, pKind)
    End Function

    Public Function SelectEntryHeatEditList(pClassId As Integer, pRoundCd As CDecoder_Base.RoundCdType) As DataTable
        Return DbRead.SelectEntryHeatList(EventID, pClassId, pRoundCd)
    End Function

    ''' <summary>
    ''' No event id is passed: the rows are addressed by their ids, and pIds, pHeats and pCarNos are
    ''' parallel lists matched by index.
    ''' </summary>
    Public Sub UpdateEntryHeatBatch(pRoundCd As CDecoder_Base.RoundCdType, pIds As List(Of Integer), pHeats As List(Of String), pCarNos As List(Of Integer))
        DbWrite.UpdateEntryHeatBatch(pRoundCd, pIds, pHeats, pCarNos)
    End Sub

    Public Sub UpdateEntryOrderBatch(pRoundCd As CDecoder_Base.RoundCdType, pIds As List(Of Integer), pOrders As List(Of Integer))
        DbWrite.UpdateEntryOrderBatch(pRoundCd, pIds, pOrders)
    End Sub

    Public Sub UpdateClassHeatCount(pClassId As Integer, pRoundCd As CDecoder_Base.RoundCdType, pHeatCount As Integer)
        DbWrite.UpdateClassHeatCount(EventID, pClassId, pRoundCd, pHeatCount)
    End Sub

    ''' <summary>
    ''' No class id is passed, so the grid order is set for the round across the loaded event.
    ''' </summary>
    Public Sub UpdateClassGridOrder(pRoundCd As CDecoder_Base.RoundCdType, pGridOrder As Integer)
        DbWrite.UpdateClassGridOrder(EventID, pRoundCd, pGridOrder)
    End Sub

    ''' <summary>
    ''' Both copy helpers take the CP data of one class within the loaded event as their source.
    ''' </summary>
    Public Sub CopyEntryHeatFromCP(pClassId As Integer)
        DbWrite.CopyEntryHeatFromCP(EventID, pClassId)
    End Sub

    Public Sub CopyClassHeatCountFromCP(pClassId As Integer)
        DbWrite.CopyClassHeatCountFromCP(EventID, pClassId)
    End Sub

    ''' <summary>
    ''' The database call takes the from and to values first, then the event and class.
    ''' </summary>
    Public Sub ChangeTPN(pFromTPN As String, pToTPN As String, pClassId As Integer)
        DbWrite.ChangeTPN(pFromTPN, pToTPN, EventID, pClassId)
    End Sub

End Class
