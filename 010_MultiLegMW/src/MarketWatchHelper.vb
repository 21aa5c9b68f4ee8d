' Turns a server response into the state behind a multi-leg market watch grid. A RecordHelper
' splits the response into records, and a ByRef record pointer walks through them in a fixed
' order: the status record, the header record, the column records, the security records and the
' row records. Securities are kept in mDatahash as MWRef objects keyed "token^exchange^market".
' Each MWRef holds parallel Rows and LegIDs lists naming the grid rows and legs that show it.
' FillCellData points the control's 2D cell array at each MWRef's MWData objects, so a broadcast
' tick sent through FillDatahash_BC_And_Attribute with pointer -1 changes the shared data, and
' PaintTick only repaints. AddRow and DeleteRow keep these links current and raise
' SendOpenCloseMessageToServer with "Open|" and "Remove|" messages.
Imports Constant.GridConstants
Imports DataForStocks
Imports Infrastructure

Public Class MarketWatchHelper

    ''' <summary>
    ''' Field indexes into the header record that FillMarketWatch reads. The numbers are positions
    ''' in the server record, so their order must match the record layout the server sends.
    ''' </summary>
    Public Enum FIELDS
        ID = 0
        USID = 1
        Name = 2
        SegmentId = 3
        Format = 4
        CreatedBy = 5
        CreatedAt = 6
        LastUpdatedBy = 7
        LastUpdatedAt = 8
        FIELD1 = 9
        FIELD2 = 10
        FIELD3 = 11
        FIELD4 = 12
        ROWSTATE = 13
        Type = 14
        Admin = 15
        NoOfLegs = 16
        SortType = 17
        SortFrequency = 18
    End Enum

    ''' <summary>
    ''' Set to the length of the row array each time FillRows runs, and lowered by one for each
    ''' successful DeleteRow.
    ''' </summary>
    Private mintMaxRowPos As Int16
    ''' <summary>
    ''' One list per leg holding the non-formula columns whose LegID is that leg. FillLegWiseCols
    ''' rebuilds it with NoOfLegs slots. A slot stays Nothing when no column belongs to that leg.
    ''' </summary>
    Private marrLegWiseCols() As Collections.ArrayList
    ''' <summary>
    ''' Columns that have FormulaText, in column-array order. Entry i supplies formula i to the
    ''' Evaluator and receives result i in evaluateRowFormulas, so the Evaluator must be rebuilt
    ''' whenever this list changes.
    ''' </summary>
    Private mFormulaCols As New Collections.ArrayList
    ''' <summary>
    ''' Maps a security key (token^exchange^market, or the field-57 key) to its MWRef. One MWRef is
    ''' shared by every row and leg that shows that security.
    ''' </summary>
    Private mDatahash As New Hashtable
    Private mobjRecordHelper As RecordSplitter.RecordHelper
    Private mobjMarketWatchControl As MultiLegMW
    Public mobjEvaluator As Evaluator
    Private mobjGetDataForStocks As DataForStocks.GetDataForStocks
    ''' <summary>
    ''' Stays -1 unless FillColumns finds a column with SortDirection &gt; 0. When several columns
    ''' qualify, the last one read wins.
    ''' </summary>
    Public mintSortableColumn As Int16 = -1
    Public Shared mblnBroadCastOverHTTP As Boolean
    Public Shared mobjHTTPBroadCastDelegate As [Delegate]


    'for paint tick
    Public mSheet As Object
    Public mExcel As Object
    ''' <summary>
    ''' Path of the colour file read by LoadUserSelectedColors. If the file is absent, the control
    ''' keeps its current colours.
    ''' </summary>
    Public Shared mstrMWColorFilePath As String
    Public Shared mintDividentRate, mintIntrestRate As Integer

    ''' <summary>
    ''' Carries the "Open|..." message from AddRow and the "Remove|..." message from DeleteRow. The
    ''' string is passed ByRef, so a handler can change it.
    ''' </summary>
    Public Shared Event SendOpenCloseMessageToServer(ByRef pstrMessage As String)
    '-------Marketwatch Constants ------
    Private mstrID As String
    Private mstrUSID As String
    Private mstrName As String
    Private mstrSegmentId As String
    Private mstrFormat As String
    Private mstrCreatedBy As String
    Private mstrCreatedAt As String
    Private mstrLastUpdatedBy As String
    Private mstrLastUpdatedAt As String
    Private mstrFIELD1 As String
    Private mstrFIELD2 As String
    Private mstrFIELD3 As String
    Private mstrFIELD4 As String
    Private mstrROWSTATE As String
    Private mstrType As String
    Private mstrAdmin As String
    Private mstrNoOfLegs As String
    ''' <summary>
    ''' Default search column, passed to the control by paint.
    ''' </summary>
    Private mstrSearchColumn As String = "SYMBOL"
    ''' <summary>
    ''' Holds an enum value despite its prefix. FillMarketWatch fills it by converting the header
    ''' field to Integer.
    ''' </summary>
    Private mstrSortType As Constant.GridConstants.SortType
    Private mstrSortFrequency As String

    'simulated data 
    Private mMarketList As New ArrayList
    Private mExchangeList As New ArrayList
    Private mNameList As New ArrayList


    Public Property ID() As String
        Get
            ID = mstrID
        End Get

        Set(ByVal Value As String)
            mstrID = Value
        End Set
    End Property
    Public Property USID() As String
        Get
            USID = mstrUSID
        End Get

        Set(ByVal Value As String)
            mstrUSID = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property
    Public Property SegmentId() As String
        Get
            SegmentId = mstrSegmentId
        End Get

        Set(ByVal Value As String)
            mstrSegmentId = Value
        End Set
    End Property
    Public Property Format() As String
        Get
            Format = mstrFormat
        End Get

        Set(ByVal Value As String)
            mstrFormat = Value
        End Set
    End Property
    Public Property CreatedBy() As String
        Get
            CreatedBy = mstrCreatedBy
        End Get

        Set(ByVal Value As String)
            mstrCreatedBy = Value
        End Set
    End Property
    Public Property CreatedAt() As String
        Get
            CreatedAt = mstrCreatedAt
        End Get

        Set(ByVal Value As String)
            mstrCreatedAt = Value
        End Set
    End Property
    Public Property LastUpdatedBy() As String
        Get
            LastUpdatedBy = mstrLastUpdatedBy
        End Get

        Set(ByVal Value As String)
            mstrLastUpdatedBy = Value
        End Set
    End Property
    Public Property LastUpdatedAt() As String
        Get
            LastUpdatedAt = mstrLastUpdatedAt
        End Get

        Set(ByVal Value As String)
            mstrLastUpdatedAt = Value
        End Set
    End Property
    Public Property FIELD1() As String
        Get
            FIELD1 = mstrFIELD1
        End Get

        Set(ByVal Value As String)
            mstrFIELD1 = Value
        End Set
    End Property
    Public Property FIELD2() As String
        Get
            FIELD2 = mstrFIELD2
        End Get

        Set(ByVal Value As String)
            mstrFIELD2 = Value
        End Set
    End Property
    Public Property FIELD3() As String
        Get
            FIELD3 = mstrFIELD3
        End Get

        Set(ByVal Value As String)
            mstrFIELD3 = Value
        End Set
    End Property
    Public Property FIELD4() As String
        Get
            FIELD4 = mstrFIELD4
        End Get

        Set(ByVal Value As String)
            mstrFIELD4 = Value
        End Set
    End Property
    Public Property ROWSTATE() As String
        Get
            ROWSTATE = mstrROWSTATE
        End Get

        Set(ByVal Value As String)
            mstrROWSTATE = Value
        End Set
    End Property
    Public Property Type() As String
        Get
            Type = mstrType
        End Get

        Set(ByVal Value As String)
            mstrType = Value
        End Set
    End Property
    Public Property Admin() As String
        Get
            Admin = mstrAdmin
        End Get

        Set(ByVal Value As String)
            mstrAdmin = Value
        End Set
    End Property
    Public Property NoOfLegs() As String
        Get
            NoOfLegs = mstrNoOfLegs
        End Get

        Set(ByVal Value As String)
            mstrNoOfLegs = Value
        End Set
    End Property
    ''' <summary>
    ''' Replacing this list on its own breaks the index alignment with Exchanges and LegNames that
    ''' FillMarketWatch sets up.
    ''' </summary>
    Public Property Markets() As ArrayList
        Get
            Markets = mMarketList
        End Get
        Set(ByVal value As ArrayList)
            mMarketList = value
        End Set
    End Property

    Public Property Exchanges() As ArrayList
        Get
            Exchanges = mExchangeList
        End Get
        Set(ByVal value As ArrayList)
            mExchangeList = value
        End Set
    End Property

    Public Property LegNames() As ArrayList
        Get
            LegNames = mNameList
        End Get
        Set(ByVal value As ArrayList)
            mNameList = value
        End Set
    End Property
    Public Property GetDataFromServer() As DataForStocks.GetDataForStocks
        Get
            GetDataFromServer = mobjGetDataForStocks
        End Get

        Set(ByVal Value As DataForStocks.GetDataForStocks)
            mobjGetDataForStocks = Value
        End Set
    End Property

    Public Property RecordHelper() As RecordSplitter.RecordHelper
        Get
            RecordHelper = mobjRecordHelper
        End Get
        Set(ByVal value As RecordSplitter.RecordHelper)
            mobjRecordHelper = value
        End Set
    End Property
    Public Shared Property BroadCastOverHTTP() As Boolean
        Get
            Return mblnBroadCastOverHTTP
        End Get
        Set(ByVal value As Boolean)
            mblnBroadCastOverHTTP = value
        End Set
    End Property
    Public Shared Property HTTPBroadCastDelegate() As [Delegate]
        Get
            Return mobjHTTPBroadCastDelegate
        End Get
        Set(ByVal value As [Delegate])
            mobjHTTPBroadCastDelegate = value
        End Set
    End Property

    Public ReadOnly Property getMarketWatchControl() As MultiLegMW
        Get
            Return mobjMarketWatchControl
        End Get
    End Property

    ''' <summary>
    ''' Returns the Int16 row count converted to a String.
    ''' </summary>
    Public ReadOnly Property MaxRowPos() As String
        Get
            Return mintMaxRowPos
        End Get
    End Property

    ''' <summary>
    ''' Returns the same value as NoOfLegs. FillCellData compares it numerically with the key count
    ''' of each row.
    ''' </summary>
    Public ReadOnly Property MaxLegs() As String
        Get
            Return mstrNoOfLegs
        End Get
    End Property

    ''' <summary>
    ''' All MWRef links and lookups in this class go through this table, so replacing it detaches
    ''' every existing row from its securities.
    ''' </summary>
    Public Property MW_Datahash() As Hashtable
        Get
            Return mDatahash
        End Get
        Set(ByVal value As Hashtable)
            mDatahash = value
        End Set
    End Property

    Public Property SortType() As Constant.GridConstants.SortType
        Get
            Return mstrSortType
        End Get
        Set(ByVal value As Constant.GridConstants.SortType)
            mstrSortType = value
        End Set
    End Property

    Public Property SortFrequency() As String
        Get
            Return mstrSortFrequency
        End Get
        Set(ByVal value As String)
            mstrSortFrequency = value
        End Set
    End Property

    Public Property MW_Leg_Wise_Columns() As ArrayList()
        Get
            Return marrLegWiseCols
        End Get
        Set(ByVal value As ArrayList())
            marrLegWiseCols = value
        End Set
    End Property

    Public Property MW_SearchColumn() As String
        Get
            Return mstrSearchColumn
        End Get
        Set(ByVal value As String)
            mstrSearchColumn = value
        End Set
    End Property

    Public Property MW_Evaluator() As Evaluator
        Get
            Return mobjEvaluator
        End Get
        Set(ByVal value As Evaluator)
            mobjEvaluator = value
        End Set
    End Property

    Public Property MW_Formula_Columns() As ArrayList
        Get
            Return mFormulaCols
        End Get
        Set(ByVal value As ArrayList)
            mFormulaCols = value
        End Set
    End Property
    ''' <summary>
    ''' A Nothing response only stores the control, and mobjRecordHelper stays Nothing until AddRow
    ''' creates one. Otherwise the response is parsed, the control's arrays are cleared and
    ''' refilled, and, when lblnDoPaint is True, the grid is painted and the sort settings are
    ''' applied.
    ''' </summary>
    Public Sub New(ByVal lstrResponse As String, ByRef pctlMarketWatchControl As MultiLegMW, Optional ByVal lblnDoPaint As Boolean = True)
        If lstrResponse Is Nothing Then
            mobjMarketWatchControl = pctlMarketWatchControl
            Exit Sub
        End If

        mobjRecordHelper = Nothing
        mobjRecordHelper = New RecordSplitter.RecordHelper(lstrResponse)

        ' isServerError either throws or returns True, so this block runs exactly when record 0
        ' reports status 0.
        If isServerError() Then
            mobjMarketWatchControl = pctlMarketWatchControl
            ' FillRows appends to an existing row array, and InitializeCellData keeps existing
            ' cells. Clearing the control's arrays first makes them build a fresh grid.
            mobjMarketWatchControl.MW_Columns_Array = Nothing
            mobjMarketWatchControl.MW_Rows_Array = Nothing
            mobjMarketWatchControl.MWData_2D_Array = Nothing
            FillMarketWatchData()
            If lblnDoPaint Then
                paint()
                SortOnColumn()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid after a column change. The rows and 2D cells are dropped and every MWRef's
    ''' Rows and LegIDs are emptied, so relinking does not create duplicates. The current
    ''' mobjRecordHelper is then parsed again from the start, and the cells, formulas and display
    ''' are refreshed.
    ''' </summary>
    Public Sub EditColumns()
        mobjMarketWatchControl.MW_Rows_Array = Nothing
        mobjMarketWatchControl.MWData_2D_Array = Nothing
        For Each lobjMWRef As MWRef In mDatahash.Values
            lobjMWRef.Rows.Clear()
            lobjMWRef.LegIDs.Clear()
        Next
        FillMarketWatchData()
        SortOnColumn()
        InitializeEvaluator()
        FillCellData()
        mobjMarketWatchControl.ShowMW()
    End Sub

    ''' <summary>
    ''' Builds an Evaluator whose formula i comes from mFormulaCols(i). With no formula columns, the
    ''' array is empty. Call this after FillLegWiseCols, so the order matches the list that
    ''' evaluateRowFormulas walks.
    ''' </summary>
    Public Sub InitializeEvaluator()
        Dim lstrFormulas() As String
        Dim lcolFormulaColumns As MWColumn
        ReDim lstrFormulas(0 To mFormulaCols.Count - 1)

        For lintCounter As Int16 = 0 To mFormulaCols.Count - 1
            lcolFormulaColumns = CType(mFormulaCols(lintCounter), MWColumn)
            lstrFormulas(lintCounter) = lcolFormulaColumns.FormulaText
        Next
        mobjEvaluator = New Evaluator(lstrFormulas)
    End Sub

    ''' <summary>
    ''' Reads the status in field 0 of record 0. A non-zero status throws an exception carrying the
    ''' text in field 1. Status 0 returns True, so the method has no False result.
    ''' </summary>
    Public Function isServerError() As Boolean
        Dim lstrError As String
        If CType(mobjRecordHelper.getField(0, 0), Integer) <> 0 Then
            lstrError = mobjRecordHelper.getField(0, 1)
            Throw New Exception("Tomcat Error : " & lstrError)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Parses a whole response with the pointer starting at 0. FillMarketWatch moves it to the
    ''' header record and then to the column-count record. FillColumns reads that count from field 2
    ''' and steps past each column record. The security and row sections are each read only when
    ''' records remain, for example when a watch has no securities yet. Every failure is rethrown
    ''' with an added message.
    ''' </summary>
    Public Function FillMarketWatchData() As Boolean
        Dim lintBC_Message_Holder As Int16
        Try
            'Marketwatch Column 
            lintBC_Message_Holder = 0
            FillMarketWatch(lintBC_Message_Holder)
            FillColumns(lintBC_Message_Holder)

            ' FillDatahash_BC_And_Attribute logs and swallows its own errors and returns Nothing,
            ' so that result is turned into an exception here. The key string it builds on this
            ' path is discarded.
            If mobjRecordHelper.numberOfRecords() > lintBC_Message_Holder Then
                If FillDatahash_BC_And_Attribute(lintBC_Message_Holder, "") Is Nothing Then
                    Throw New Exception("Error in FillDatahash_BC_And_Attribute")
                End If
            End If
            ' Checked a second time because the security section may have used up the remaining
            ' records, leaving no rows.
            If mobjRecordHelper.numberOfRecords() > lintBC_Message_Holder Then
                FillRows(lintBC_Message_Holder)
                FillDatahash_Rows_And_Legids()
                FillLegWiseCols()
                InitializeEvaluator()
                InitializeCellData()
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Marketwatch col error : ", ex)
        End Try
    End Function

    ''' <summary>
    ''' Moves the pointer forward once before reading, past the status record, and once after
    ''' reading, so that it ends on the column-count record FillColumns expects. Each field is read
    ''' by its FIELDS index.
    ''' </summary>
    Private Function FillMarketWatch(ByRef pintReocrdPointer As Int16) As Boolean
        Try
            pintReocrdPointer += 1
            mstrID = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.ID)
            mstrUSID = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.USID)
            mstrName = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.Name)
            mstrSegmentId = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.SegmentId)
            mstrFormat = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.Format)
            mstrCreatedBy = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.CreatedBy)
            mstrCreatedAt = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.CreatedAt)
            mstrLastUpdatedBy = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.LastUpdatedBy)
            mstrLastUpdatedAt = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.LastUpdatedAt)
            mstrFIELD1 = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.FIELD1)
            mstrFIELD2 = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.FIELD2)
            mstrFIELD3 = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.FIELD3)
            mstrFIELD4 = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.FIELD4)
            mstrROWSTATE = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.ROWSTATE)
            mstrType = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.Type)
            mstrAdmin = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.Admin)
            mstrNoOfLegs = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.NoOfLegs)
            ' A SortType field that does not convert to Integer throws here, and the catch below
            ' rethrows it.
            mstrSortType = CType(mobjRecordHelper.getField(pintReocrdPointer, FIELDS.SortType), Integer)
            mstrSortFrequency = mobjRecordHelper.getField(pintReocrdPointer, FIELDS.SortFrequency)


            ' FIELD4 holds comma-separated "name^exchange^market" entries. For "A^1^2,B^3", only
            ' A, 1 and 2 are added, because an entry with fewer than three parts is skipped and
            ' parts after the third are ignored. The lists are appended to and not cleared first.
            Dim lstrFIELD4() As String = mstrFIELD4.Split(",")
            Dim NameExchangeMarket() As String
            For lintCtr As Int16 = 0 To lstrFIELD4.Length - 1
                NameExchangeMarket = lstrFIELD4(lintCtr).Split("^")
                If NameExchangeMarket.Length >= 3 Then
                    mNameList.Add(NameExchangeMarket(0))
                    mExchangeList.Add(NameExchangeMarket(1))
                    mMarketList.Add(NameExchangeMarket(2))
                End If
            Next
            pintReocrdPointer += 1
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Error in FillColumns: Error is ", ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads the column count from field 2 of the current record, then turns each following record
    ''' into an MWColumn that can use mNameList. A count of 0 gives an empty column array. The
    ''' pointer ends on the first record after the columns.
    ''' </summary>
    Private Function FillColumns(ByRef pintReocrdPointer As Int16) As Boolean
        Try
            Dim lintDatarecordCount As Int16
            Dim lintCtr As Int16
            Dim lobjMWColumns() As MWColumn
            lintDatarecordCount = mobjRecordHelper.getField(pintReocrdPointer, 2)
            ReDim lobjMWColumns(0 To lintDatarecordCount - 1)


            Dim larrTemp() As String

            pintReocrdPointer += 1

            For lintCtr = 0 To lintDatarecordCount - 1
                larrTemp = mobjRecordHelper.getRecord(pintReocrdPointer)
                ' A non-blank position field is replaced by the loop index, so columns are
                ' numbered 0, 1, 2 in record order whatever the server sent. For example, "5"
                ' arriving on the third column becomes 2. A blank field is passed on unchanged.
                If larrTemp(3).Trim().Length > 0 Then
                    If larrTemp(3) <> lintCtr Then
                        larrTemp(3) = lintCtr
                    End If
                End If
                lobjMWColumns(lintCtr) = New MWColumn(larrTemp, mNameList)
                If lobjMWColumns(lintCtr).SortDirection > 0 Then
                    mintSortableColumn = lobjMWColumns(lintCtr).Position
                End If
                pintReocrdPointer += 1
            Next
            mobjMarketWatchControl.MW_Columns_Array = lobjMWColumns
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Error in FillColumns: Error is ", ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads the row count from field 2 of the current record and builds MWRow objects from the
    ''' records that follow. Returns the keys of every row it added, joined by "~" into one flat
    ''' list. Rows already in the control are kept and the new rows are appended after them.
    ''' </summary>
    Private Function FillRows(ByRef pintReocrdPointer As Int16) As String
        Try
            Dim lintDatarecordCount As Int16
            Dim lintCounter As Int16
            Dim larrRow() As MWRow
            Dim larrRecord() As String
            Dim lstrBCMessageArrived_OR_ReturnKeys As String = ""
            Dim lstrNewBuffer As String = ""
            Dim lobjMwRow As MWRow

            lintDatarecordCount = mobjRecordHelper.getField(pintReocrdPointer, 2)
            lintCounter = 0
            lstrBCMessageArrived_OR_ReturnKeys = ""
            lstrNewBuffer = ""
            pintReocrdPointer += 1
            ' Clamps the count to the records that remain. With 10 records, the pointer at 7 and a
            ' declared count of 5, only 3 rows are read.
            If mobjRecordHelper.numberOfRecords() - pintReocrdPointer - lintDatarecordCount < 0 Then
                lintDatarecordCount = CType(mobjRecordHelper.numberOfRecords() - pintReocrdPointer, Int16) 'instead of throwing exception so that next row can also be processed...
            End If
            larrRow = mobjMarketWatchControl.MW_Rows_Array
            ' On an append, the array grows by the new count and the loop starts at the old
            ' length. With 4 existing rows and 2 new ones, slots 4 and 5 are filled, and the count
            ' becomes the new total of 6 for the loop bound.
            If larrRow Is Nothing Then
                ReDim larrRow(0 To lintDatarecordCount - 1)
            Else
                lintCounter = larrRow.Length
                ReDim Preserve larrRow(0 To larrRow.Length - 1 + lintDatarecordCount)
                lintDatarecordCount = larrRow.Length
            End If


            For lintCounter = lintCounter To lintDatarecordCount - 1
                If mobjRecordHelper.numberOfRecords() > pintReocrdPointer Then
                    larrRecord = mobjRecordHelper.getRecord(pintReocrdPointer)
                    lobjMwRow = New MWRow(larrRecord)

                    ' A row whose PositionOnScreen equals Nothing, the default for its type, takes
                    ' its slot index instead.
                    If lobjMwRow.PositionOnScreen = Nothing Then
                        lobjMwRow.PositionOnScreen = CType(lintCounter, Int16)
                    End If
                    ' Rows sit 20 units apart vertically, so slot 3 is placed at 60.
                    lobjMwRow.YPosition = lintCounter * 20
                    larrRow(lintCounter) = lobjMwRow
                    pintReocrdPointer += 1
                    lstrBCMessageArrived_OR_ReturnKeys = lstrBCMessageArrived_OR_ReturnKeys & lstrNewBuffer & Join(lobjMwRow.KeysTEM, "~")
                    lstrNewBuffer = "~"
                Else
                    Logger.WriteLog("Less row data send by server against explisitly declared in the header.  ---->" & mobjRecordHelper.GetActualData())
                    Exit For
                End If
            Next
            ' Counts every slot in the array, including any left Nothing by an early exit.
            mintMaxRowPos = larrRow.Length
            mobjMarketWatchControl.MW_Rows_Array = larrRow
            Return lstrBCMessageArrived_OR_ReturnKeys

        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Error in FillRows: Error is ", ex)

        End Try

    End Function


    'pintReocrdPointer and pstrBCMessageArrived_OR_ReturnKeys 
    Public Function FillDatahash_BC_And_Attribute(ByRef pintReocrdPointer As Int16, ByRef pstrBCMessageArrived_OR_ReturnKeys As String) As ArrayList
        Try
            Dim lintDatarecordCount As Int16
            Dim larrData() As String
            Dim lblnIsBCMessage As Boolean
            Dim llngDataIndex As Int16
            Dim lobjMWRef As MWRef
            Dim larrMWRef As New ArrayList
            Dim lstrNewBuffer As String = ""
            Dim lblnIsDataHoldingBC As Boolean
            Dim lrecordhelper As RecordSplitter.RecordHelper
            lintDatarecordCount = 0


            lblnIsBCMessage = False
            ' Broadcast mode: record 0 of the new helper is processed, and the count of 1 is taken
            ' from the pointer after it is reset to 0.
            If pintReocrdPointer = -1 Then
                pintReocrdPointer = 0
                lrecordhelper = New RecordSplitter.RecordHelper(pstrBCMessageArrived_OR_ReturnKeys)
                lintDatarecordCount = pintReocrdPointer + 1
                lblnIsDataHoldingBC = True
            Else
                lintDatarecordCount = CType(mobjRecordHelper.getField(pintReocrdPointer, 2), Integer)
                pintReocrdPointer += 1
                lrecordhelper = mobjRecordHelper
                lblnIsBCMessage = True
            End If

            For llngDataIndex = 0 To lintDatarecordCount - 1
                larrData = lrecordhelper.getRecord(pintReocrdPointer)

                Dim lstrKeys As String = ""
                ' A key is made from fields 4, 2 and 3. When all three are numerically 0, field 57
                ' is used instead, which requires at least 58 fields. A non-numeric value makes
                ' CDbl throw, and the method then returns Nothing.
                If CDbl(larrData(4)) = 0 _
                AndAlso CDbl(larrData(2)) = 0 _
                AndAlso CDbl(larrData(3)) = 0 Then

                    Logger.WriteLog("Token , Source and Market are 0 so fetching the key from SecurityKey_MW_EMT_Token")
                    If larrData.Length > 57 Then
                        lstrKeys = larrData(57).Trim()
                    Else
                        Logger.WriteLog("Corrupt 61 Message from the server .")
                    End If
                Else
                    lstrKeys = larrData(4) & "^" & larrData(2) & "^" & larrData(3)
                End If

                ' Records that give a blank key are skipped, but the pointer still advances past
                ' them.
                If Not String.IsNullOrWhiteSpace(lstrKeys) Then
                    lobjMWRef = mDatahash.Item(lstrKeys)

                    ' A broadcast for a key that is not in the table, for example after DeleteRow
                    ' removed its last row, stops the method and returns Nothing. No new entry is
                    ' added.
                    If lblnIsDataHoldingBC = True AndAlso (lobjMWRef Is Nothing) Then
                        'hash has been reset.
                        Return Nothing
                    End If

                    If lobjMWRef Is Nothing Then
                        lobjMWRef = New MWRef(larrData)
                        mDatahash.Add(lstrKeys, lobjMWRef)
                    Else
                        ' The lock on the MWRef keeps concurrent updates to the same security from
                        ' interleaving. The method repaints only when setAttributes returns True
                        ' and the control is active.
                        SyncLock lobjMWRef
                            If lobjMWRef.setAttributes(larrData, pstrBCMessageArrived_OR_ReturnKeys) Then
                                If mobjMarketWatchControl.IsActive Then
                                    PaintTick(lobjMWRef)
                                End If
                            End If
                        End SyncLock
                    End If
                    larrMWRef.Add(lobjMWRef)
                    ' Keys are collected only in response mode. In broadcast mode the ByRef string
                    ' still holds the raw message that was passed in.
                    If lblnIsBCMessage Then
                        pstrBCMessageArrived_OR_ReturnKeys = pstrBCMessageArrived_OR_ReturnKeys & lstrNewBuffer & lstrKeys
                        lstrNewBuffer = "~"
                    End If
                    lstrKeys = Nothing
                End If
                pintReocrdPointer += 1
            Next
            larrData = Nothing
            lrecordhelper = Nothing
            Return larrMWRef
        Catch ex As Exception
            Logger.WriteLog("Error FillDatahash_BC_And_Attribute " & ex.StackTrace)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Links rows to securities. Starting at pintRow, or at 0 when pintRow is -1, each leg key of
    ''' each row is looked up. The row and leg index are added to that MWRef's parallel Rows and
    ''' LegIDs lists, and the row is bound to the MWRef by FillRowData. Linking stops at the first
    ''' Nothing row. A leg key missing from mDatahash ends the method with an exception.
    ''' </summary>
    Private Function FillDatahash_Rows_And_Legids(Optional ByVal pintRow As Int16 = -1) As Boolean

        Dim lintCounter As Int16 = 0
        Dim larrRows() As MWRow = mobjMarketWatchControl.MW_Rows_Array
        If larrRows Is Nothing Then
            Throw New Exception("Row in Marketwatch is blank")
        End If
        If pintRow <> -1 Then
            lintCounter = pintRow
        End If
        Try
            For lintCounter = lintCounter To larrRows.Length - 1
                Dim lobjMwRow As MWRow
                lobjMwRow = larrRows(lintCounter)
                If lobjMwRow IsNot Nothing Then
                    Dim lintLegid As Int16
                    Dim lintLastLeg As Int16 = lobjMwRow.KeysTEM.Length - 1
                    For lintLegid = 0 To lintLastLeg
                        Dim lstrKeysTEM As String = lobjMwRow.KeysTEM(lintLegid)

                        Dim lobjMWRef As MWRef = CType(mDatahash.Item(lstrKeysTEM), MWRef)

                        Dim llstMWRows As ArrayList = lobjMWRef.Rows
                        Dim lstMWLegIDs As ArrayList = lobjMWRef.LegIDs
                        If lobjMWRef IsNot Nothing Then
                            ' A row with more than one key (lintLastLeg > 0) always adds a link. A
                            ' single-key row adds one only if the security has no links yet. If
                            ' two single-key rows show the same security, only the first is
                            ' linked.
                            If lintLastLeg > 0 Then
                                llstMWRows.Add(lobjMwRow)
                                lstMWLegIDs.Add(lintLegid)
                            ElseIf llstMWRows.Count = 0 AndAlso lstMWLegIDs.Count = 0 Then
                                llstMWRows.Add(lobjMwRow)
                                lstMWLegIDs.Add(lintLegid)
                            End If
                        Else
                            Throw New Exception("Broadcast Data is not there for " & vbCrLf & " row : " & lintCounter & vbCrLf & " Leg : " & lintLegid & vbCrLf & " security Market|Token|Exchange: " & lobjMwRow.KeysTEM(lintLegid) & vbCrLf & " is not There ....")
                        End If
                        lobjMwRow.FillRowData(lintLegid, lobjMWRef)
                    Next lintLegid
                Else
                    Exit For
                End If
            Next lintCounter
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Error in FillDatahash_BC_Attribute: Error is ", ex)
        End Try
    End Function

    ''' <summary>
    ''' For each row linked to the security, the Evaluator is run on that row's FormulaContext.
    ''' Result i goes into the cell at the row's PositionOnScreen and the Position of formula column
    ''' i, formatted to four decimals. Returns True when any cell ends UP or Down. Errors are logged
    ''' and the flag set so far is returned.
    ''' </summary>
    Public Function evaluateRowFormulas(ByRef pobjMWRef As MWRef) As Boolean
        Dim lblnDoPaint As Boolean

        Dim larrrows As ArrayList = pobjMWRef.Rows

        Dim lobjMWData As MWData
        Dim lintLeg As Int16
        Dim lintPosition As Int16
        Dim larrResult() As Element
        Dim lobjMwRow As MWRow

        Try
            For lintCounter As Int16 = 0 To larrrows.Count - 1
                lobjMwRow = CType(larrrows(lintCounter), MWRow)
                lintPosition = lobjMwRow.PositionOnScreen
                larrResult = mobjEvaluator.Evaluate(lobjMwRow.FormulaContext)
                For lintCounter2 As Int16 = 0 To mFormulaCols.Count - 1
                    Dim lobjMWColumn As MWColumn = CType(mFormulaCols(lintCounter2), MWColumn)
                    lintLeg = lobjMWColumn.Position
                    lobjMWData = mobjMarketWatchControl.MWData_2D_Array(lintPosition)(lintLeg)
                    Dim lstrResult As String = larrResult(lintCounter2).DoubleValue.ToString("0.0000")

                    ' Each Yield column is forced to "0.0000" when the matching price of leg 0
                    ' (LastTradePrice, BuyPrice or SellPrice) is 0.
                    If lobjMWColumn.Name = "Yield" Then
                        Dim lobjMWDataYieldFrom As MWData = CType(lobjMwRow.FormulaContext.GetVarValue("0.LastTradePrice"), MWData)
                        If lobjMWDataYieldFrom IsNot Nothing Then
                            If CType(lobjMWDataYieldFrom.Value, Double) = 0 Then
                                lstrResult = "0.0000"
                            End If
                        End If
                    ElseIf lobjMWColumn.Name = "Yield Bid" Then
                        Dim lobjMWDataYieldFrom As MWData = CType(lobjMwRow.FormulaContext.GetVarValue("0.BuyPrice"), MWData)
                        If lobjMWDataYieldFrom IsNot Nothing Then
                            If CType(lobjMWDataYieldFrom.Value, Double) = 0 Then
                                lstrResult = "0.0000"
                            End If
                        End If
                    ElseIf lobjMWColumn.Name = "Yield Ask" Then
                        Dim lobjMWDataYieldFrom As MWData = CType(lobjMwRow.FormulaContext.GetVarValue("0.SellPrice"), MWData)
                        If lobjMWDataYieldFrom IsNot Nothing Then
                            If CType(lobjMWDataYieldFrom.Value, Double) = 0 Then
                                lstrResult = "0.0000"
                            End If
                        End If
                    End If

                    Dim ldblValueTobeCompared As Double
                    ' A blank or non-numeric current value compares as 0. A first result of 5.0000
                    ' against a blank cell therefore becomes UP, and a result of 0 becomes
                    ' NoChange with the blank replaced by "0.0000".
                    If ((lobjMWData.Value.Trim() <> "") AndAlso IsNumeric(lobjMWData.Value)) Then
                        ldblValueTobeCompared = CDbl(CDbl(lobjMWData.Value).ToString("0.0000"))
                    Else
                        ldblValueTobeCompared = 0
                    End If

                    ' Rows whose key string from GetKeys contains "^-1^-1" get a blank string cell
                    ' in place of a formula result.
                    If mobjMarketWatchControl.GetKeys(CInt(lintPosition), -1).IndexOf("^-1^-1") = -1 Then
                        ' Values are compared after rounding to four decimals. "101.25" against a
                        ' result of 101.2500 is NoChange and keeps the old text, while a result of
                        ' 101.3 is UP and stores "101.3000".
                        If CDbl(lstrResult) > CDbl(ldblValueTobeCompared) Then
                            lobjMWData.State = CellState.UP
                            lobjMWData.Value = lstrResult
                        ElseIf CDbl(lstrResult) < CDbl(ldblValueTobeCompared) Then
                            lobjMWData.State = CellState.Down
                            lobjMWData.Value = lstrResult
                        Else
                            lobjMWData.State = CellState.NoChange
                            If lobjMWData.Value.Trim() = "" Then
                                lobjMWData.Value = lstrResult
                            End If

                        End If
                    Else
                        lobjMWData.State = CellState.NoChange
                        lobjMWData.Type = DataType.STR
                        lobjMWData.Value = ""

                    End If


                    If lobjMWData.State = CellState.UP OrElse lobjMWData.State = CellState.Down Then
                        lblnDoPaint = True
                    End If
                Next
            Next
        Catch ex As Exception
            Logger.WriteLog("Error in evaluateRowFormulas. " & ex.Message)
            Logger.WriteLog("Error in evaluateRowFormulas. " & ex.StackTrace)
        End Try

        Return lblnDoPaint
    End Function

    ''' <summary>
    ''' Splits the control's columns into per-leg lists, for columns with no formula, and
    ''' mFormulaCols, for columns with a formula. marrLegWiseCols is recreated with NoOfLegs slots,
    ''' so "2" gives slots 0 and 1. A LegID outside that range throws. mFormulaCols is cleared
    ''' first, so repeated calls do not add duplicates.
    ''' </summary>
    Private Function FillLegWiseCols() As Boolean
        Dim llstTemp As ArrayList
        Dim larrColumns() As MWColumn
        Dim lobjMWColumn As MWColumn
        Dim lintColumnCounter As Int16
        Dim lstrFormula As String
        Try
            larrColumns = mobjMarketWatchControl.MW_Columns_Array
            If larrColumns Is Nothing Then
                Throw New Exception("inside lobjMWColumns obj is Nothing")
            End If
            ReDim marrLegWiseCols(0 To mstrNoOfLegs - 1)
            mFormulaCols.Clear()
            For lintColumnCounter = 0 To larrColumns.Length - 1

                lobjMWColumn = larrColumns(lintColumnCounter)

                ' Trim returns "" for Nothing, so a column with no FormulaText counts as a leg
                ' column.
                lstrFormula = Trim(lobjMWColumn.FormulaText) & ""
                If lstrFormula = "" Then
                    Dim lintLeg As Int16 = lobjMWColumn.LegID
                    llstTemp = marrLegWiseCols(lintLeg)
                    If llstTemp Is Nothing Then
                        llstTemp = New ArrayList
                        marrLegWiseCols(lintLeg) = llstTemp
                    End If
                    llstTemp.Add(lobjMWColumn)
                Else
                    If mFormulaCols Is Nothing Then
                        mFormulaCols = New ArrayList
                    End If
                    mFormulaCols.Add(lobjMWColumn)
                End If
            Next lintColumnCounter
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Error in FillDatahash : Error is ", ex)
        End Try
    End Function

    ''' <summary>
    ''' Resets every non-Nothing MWData of the keyed security to NoChange and repaints it if the
    ''' control is active. Returns False only for a key that is not in the table. A blank key and
    ''' any caught error both return True.
    ''' </summary>
    Public Function PaintRowState(ByVal lstrKey As String) As Boolean
        Dim lobjMWRef As MWRef
        Try
            If Not String.IsNullOrWhiteSpace(lstrKey) Then
                lobjMWRef = mDatahash.Item(lstrKey)
                If lobjMWRef Is Nothing Then
                    Return False
                End If
                If (Not lobjMWRef Is Nothing) Then
                    For lintCtr As Int16 = 0 To lobjMWRef.MWDataArray.Length - 1
                        If Not (lobjMWRef.MWDataArray(lintCtr) Is Nothing) Then
                            lobjMWRef.MWDataArray(lintCtr).State = CellState.NoChange
                        End If
                    Next
                    If mobjMarketWatchControl.IsActive Then
                        PaintTick(lobjMWRef)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return True
    End Function

#Region "Delete and add row"

    ''' <summary>
    ''' Unless pblnForLocal is True, the delete request is posted on a background task that this
    ''' method does not wait for. The request carries rowcount, MWTID&lt;n&gt; and
    ''' MWTROWSTATE&lt;n&gt; for each leg, then two empty key/value pairs. A Remove message listing
    ''' the row's keys joined by "~" is then raised. Local unlinking happens only while the parent
    ''' form is visible. In that case the method returns True and lowers mintMaxRowPos; otherwise it
    ''' returns False and changes nothing locally.
    ''' </summary>
    Public Function DeleteRow(ByVal pintRowIndex As Integer, ByVal pobjMWRow As MWRow, Optional ByVal pblnForLocal As Boolean = False) As Boolean
        Dim llstrKeys As New ArrayList
        Dim llstrValues As New ArrayList
        Dim lstrMessage As String = ""

        If mobjMarketWatchControl.MW_Rows_Array.Length < 0 Then Return False
        Dim lintCounter As Int16
        lintCounter = pobjMWRow.KeysTEM.Length
        If pblnForLocal = False Then
            Task.Factory.StartNew(Sub()
                                      Dim larrKeys As String()
                                      Dim querystring As String
                                      Dim larrValues As String()
                                      Dim larrIDs As Integer() = pobjMWRow.IDs

                                      llstrKeys.Add("rowcount")
                                      llstrValues.Add(lintCounter.ToString)
                                      For lintcount As Int16 = 0 To lintCounter - 1
                                          llstrKeys.Add("MWTID" & lintcount)
                                          llstrValues.Add(larrIDs(lintcount).ToString)
                                          llstrKeys.Add("MWTROWSTATE" & lintcount)
                                          llstrValues.Add(pobjMWRow.RowStates(lintcount).ToString)
                                      Next

                                      llstrKeys.Add("")
                                      llstrValues.Add("")
                                      llstrKeys.Add("")
                                      llstrValues.Add("")

                                      querystring = Constants.MarketwatchConstants.URL_DELETE_ARBITRAGE_MARKET_WATCH_TOKENS
                                      larrKeys = llstrKeys.ToArray(GetType(String))
                                      larrValues = llstrValues.ToArray(GetType(String))

                                      mobjGetDataForStocks.GetDataFromServer(querystring, larrKeys, larrValues, False, Nothing)
                                  End Sub)
        Else
            lstrMessage = "0|Scrip Successfully Deleted|"
        End If

        Dim lstrOpenCloseMessage As String
        lstrOpenCloseMessage = "Remove|" & mobjGetDataForStocks.UserId & "|" & mobjGetDataForStocks.ConnectionParameters.LoginKeyValue & "|" & mstrID & "|"
        Dim lstrStrUpByComma As String = ""
        For lintCount As Int16 = 0 To lintCounter - 1
            lstrOpenCloseMessage = lstrOpenCloseMessage & lstrStrUpByComma & pobjMWRow.KeysTEM(CType(lintCount, Int16))
            lstrStrUpByComma = "~"
        Next
        RaiseEvent SendOpenCloseMessageToServer(lstrOpenCloseMessage)

        If mobjMarketWatchControl IsNot Nothing AndAlso mobjMarketWatchControl.ParentForm IsNot Nothing AndAlso mobjMarketWatchControl.ParentForm.Visible Then
            ' Locks on the parent form, the same object AddRow locks on, so adding and deleting
            ' rows do not interleave.
            SyncLock mobjMarketWatchControl.ParentForm
                Try
                    Dim lobjMWRef As MWRef
                    Dim llstMWRows As ArrayList
                    Dim lstMWLegIDs As ArrayList
                    Dim llstrKey As String
                    For pintKeyCounter As Int16 = 0 To lintCounter - 1
                        llstrKey = pobjMWRow.KeysTEM(pintKeyCounter)
                        lobjMWRef = mDatahash.Item(llstrKey)
                        If lobjMWRef IsNot Nothing Then
                            llstMWRows = lobjMWRef.Rows
                            lstMWLegIDs = lobjMWRef.LegIDs
                            If lobjMWRef IsNot Nothing Then
                                ' Walks backwards so that RemoveAt on the parallel LegIDs list
                                ' does not shift the indexes still to be visited. Every link whose
                                ' row is at pintRowIndex is removed.
                                For lintCount As Int16 = llstMWRows.Count - 1 To 0 Step -1
                                    Dim temp As MWRow
                                    temp = CType(llstMWRows(lintCount), MWRow)
                                    If temp.PositionOnScreen = pintRowIndex Then
                                        llstMWRows.Remove(temp)
                                        lstMWLegIDs.RemoveAt(lintCount)
                                    End If
                                Next
                                ' A security with no rows left is dropped from the table. Later
                                ' broadcasts for it then make FillDatahash_BC_And_Attribute return
                                ' Nothing.
                                If llstMWRows.Count = 0 Then
                                    mDatahash.Remove(llstrKey)
                                    lobjMWRef.MWDataArray = Nothing
                                    lobjMWRef = Nothing
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception
                    Logger.WriteLog("Error in Delete Row " & ex.Message)
                End Try
            End SyncLock
            mintMaxRowPos = mintMaxRowPos - 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds rows from a server response while holding the parent-form lock. In this response,
    ''' record 0 holds the status in fields 0 and 1 and the security count in field 2, and the row
    ''' section follows. Only the new rows are linked and filled, then the Open message is raised
    ''' and a row is repainted and selected. Any exception, including a non-zero status, is logged
    ''' and returns False.
    ''' </summary>
    Public Function AddRow(ByVal pstrResponse As String) As Boolean
        Dim lblnDoPaint As Boolean
        Dim lintDataRecordPointer As Int16 = 0
        AddRow = True

        SyncLock mobjMarketWatchControl.ParentForm
            Try

                Dim larrLocalKeys As ArrayList
                Dim lstrKeys As String
                Dim lintCounter As Int16
                mobjRecordHelper = Nothing
                mobjRecordHelper = New RecordSplitter.RecordHelper(pstrResponse)

                If isServerError() Then
                    ' More than one security record means the whole grid is refilled and the last
                    ' row is selected. Otherwise the control shifts rows and the row below the
                    ' current one is handled.
                    If mobjRecordHelper.getField(0, 2) > 1 Then
                        lblnDoPaint = True
                    End If
                    lstrKeys = ""
                    larrLocalKeys = FillDatahash_BC_And_Attribute(lintDataRecordPointer, lstrKeys)
                    If larrLocalKeys Is Nothing Then
                        Throw New Exception("Error in FillDatahash_BC_And_Attribute")
                    End If
                    ' The old row count marks where the new rows start, so
                    ' FillDatahash_Rows_And_Legids does not link existing rows a second time.
                    Dim lintFirstNewRow As Int16 = 0
                    If mobjMarketWatchControl.MW_Rows_Array IsNot Nothing Then lintFirstNewRow = CType(mobjMarketWatchControl.MW_Rows_Array.Length, Int16)
                    FillRows(lintDataRecordPointer)
                    FillDatahash_Rows_And_Legids(lintFirstNewRow)
                    FillLegWiseCols()
                    InitializeEvaluator()
                    InitializeCellData()
                    If larrLocalKeys Is Nothing = False Then
                        For lintCounter = 0 To larrLocalKeys.Count - 1
                            Dim lobjMWRef As MWRef
                            lobjMWRef = CType(larrLocalKeys(lintCounter), MWRef)
                            ' Fills cells for every row linked to each security in the response,
                            ' not only the new rows.
                            FillCellData("", lobjMWRef)
                            evaluateRowFormulas(lobjMWRef) ''This is necessary , we may miss a tick while adding a row.
                        Next
                    End If
                    If lblnDoPaint = True Then
                        mobjMarketWatchControl.FillData(False)
                    Else
                        mobjMarketWatchControl.OnRowShifted(mobjMarketWatchControl.MWData_2D_Array.Length - 1, mobjMarketWatchControl.CurRow + 1)
                    End If
                    Dim lstrOpenCloseMessage As String
                    ' The keys joined by "~" that FillDatahash_BC_And_Attribute built are sent
                    ' with the user, the login key and the watch ID.
                    lstrOpenCloseMessage = "Open|" & mobjGetDataForStocks.UserId & "|" & mobjGetDataForStocks.ConnectionParameters.LoginKeyValue & "|" & mstrID & "|" & lstrKeys
                    RaiseEvent SendOpenCloseMessageToServer(lstrOpenCloseMessage)
                    If lblnDoPaint = True Then
                        mobjMarketWatchControl.RePaintRow(mobjMarketWatchControl.MaxRow - 1)
                        mobjMarketWatchControl.OnItemClicked(mobjMarketWatchControl.MaxRow - 1, mobjMarketWatchControl.CurCol)
                    Else
                        ' If a row exists below the current one, that row is repainted and
                        ' selected. Otherwise only the current row is repainted.
                        If mobjMarketWatchControl.MWData_2D_Array.Length - 1 >= mobjMarketWatchControl.CurRow + 1 Then
                            mobjMarketWatchControl.RePaintRow(mobjMarketWatchControl.CurRow + 1)
                            mobjMarketWatchControl.OnItemClicked(mobjMarketWatchControl.CurRow + 1, mobjMarketWatchControl.CurCol)
                        Else
                            mobjMarketWatchControl.RePaintRow(mobjMarketWatchControl.CurRow)
                        End If
                    End If
                End If
            Catch ex As Exception
                AddRow = False
                Logger.WriteLog("Error while adding Row to MarketWatch " & ex.Message)
            End Try
        End SyncLock
        Return AddRow
    End Function

#End Region

    ''' <summary>
    ''' SortOnColumn hands the sortable column to the control and, unless SortFrequency is "-1",
    ''' starts the auto-sort timer with the frequency in seconds times 1000, so "5" gives 5000.
    ''' AutoFreq sets the interval to the raw SortFrequency, clears the sortable column to -1 and
    ''' stops the timer; FillCellData then calls AutoShort. None clears the column and stops the
    ''' timer.
    ''' </summary>
    Public Sub SortOnColumn()

        If SortType = Constant.GridConstants.SortType.SortOnColumn Then
            mobjMarketWatchControl.mintSortableColumn = mintSortableColumn
            If SortFrequency <> -1 Then
                mobjMarketWatchControl.AutoSortTimer.Interval = SortFrequency * 1000
                mobjMarketWatchControl.AutoSortTimer.Start()
            End If
        ElseIf SortType = Constant.GridConstants.SortType.AutoFreq Then
            mobjMarketWatchControl.AutoSortTimer.Interval = SortFrequency
            mobjMarketWatchControl.mintSortableColumn = mintSortableColumn
            mobjMarketWatchControl.mintSortableColumn = -1
            mobjMarketWatchControl.AutoSortTimer.Stop()
        ElseIf SortType = Constant.GridConstants.SortType.None Then
            mobjMarketWatchControl.mintSortableColumn = -1
            mobjMarketWatchControl.AutoSortTimer.Stop()
        End If
    End Sub

    ''' <summary>
    ''' The colours are loaded before the cells are filled and the grid is shown, so the first
    ''' display already uses them. Any error is rethrown with an added message.
    ''' </summary>
    Public Function paint() As Boolean
        Try
            LoadUserSelectedColors()
            FillCellData()
            mobjMarketWatchControl.SearchColumn = mstrSearchColumn
            mobjMarketWatchControl.ShowMW()
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "Error while painting ", ex)
        End Try

    End Function

    ''' <summary>
    ''' Fills the cells of every security, then evaluates the formulas of every security. In
    ''' AutoFreq mode it calls AutoShort once for each security. Returns False after success and
    ''' throws on error.
    ''' </summary>
    Public Function FillCellData() As Boolean
        Try
            Dim lstrHTKeyTEM As String
            For Each lstrHTKeyTEM In mDatahash.Keys
                FillCellData(lstrHTKeyTEM)
            Next

            If mDatahash IsNot Nothing AndAlso mDatahash.Count > 0 Then
                For Each lobjMWRef As MWRef In mDatahash.Values
                    evaluateRowFormulas(lobjMWRef)
                    If lobjMWRef IsNot Nothing Then
                        If SortType = Constant.GridConstants.SortType.AutoFreq Then
                            mobjMarketWatchControl.AutoShort()
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & "PaintRows : ", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Points the 2D cells of each linked row at the security's MWData objects, so later updates to
    ''' the MWRef show without copying. With pobjMWRef, every leg index found in its LegIDs is
    ''' filled. Without it, the MWRef is looked up by pstrHTKeyTEM and each leg whose key matches is
    ''' filled. Formula cells of the affected rows are then reset.
    ''' </summary>
    Private Function FillCellData(ByVal pstrHTKeyTEM As String, Optional ByVal pobjMWRef As MWRef = Nothing) As Boolean 'evaluVatecoloumn
        Try

            Dim larr2DMWData()() As MWData = mobjMarketWatchControl.MWData_2D_Array
            Dim lstrKeysTEM() As String

            Dim lobjMWColumn As MWColumn

            Dim lobjMWRef As MWRef

            If Not pobjMWRef Is Nothing Then
                lobjMWRef = pobjMWRef
            Else
                lobjMWRef = CType(mDatahash.Item(pstrHTKeyTEM), MWRef)
            End If

            Dim llstRows As ArrayList
            Dim llstLegIDS As ArrayList
            Dim larrRows() As MWRow

            llstRows = lobjMWRef.Rows
            llstLegIDS = lobjMWRef.LegIDs
            larrRows = CType(llstRows.ToArray(GetType(MWRow)), MWRow())
            For lintCtr As Int16 = 0 To larrRows.Length - 1
                Dim lobjMWRow As MWRow = larrRows(lintCtr)

                lstrKeysTEM = lobjMWRow.KeysTEM

                ' A row whose key count differs from MaxLegs is skipped, and the user is asked to
                ' delete that row.
                If MaxLegs = lstrKeysTEM.Length Then
                    For lintCtr2 As Int16 = 0 To lstrKeysTEM.Length - 1
                        Dim lstrKey As String = lstrKeysTEM(lintCtr2)
                        If Not (pobjMWRef Is Nothing) Then
                            For lintKeyIndex As Int16 = 0 To llstLegIDS.Count - 1
                                If llstLegIDS(lintKeyIndex) = lintCtr2 Then
                                    Dim larrLegs() As MWColumn
                                    Dim larrMWData() As MWData

                                    larrLegs = CType(marrLegWiseCols(CType(llstLegIDS(lintKeyIndex), Integer)).ToArray(GetType(MWColumn)), MWColumn())
                                    larrMWData = lobjMWRef.MWDataArray

                                    For lintColumCounter As Int16 = 0 To larrLegs.Length - 1
                                        Dim lstrPositionInhash As String
                                        Dim lstrPositionInMessage As String
                                        Dim lstrTitle As String

                                        lobjMwColumn = larrLegs(lintColumCounter)
                                        lstrPositionInhash = lobjMwColumn.Position
                                        lstrPositionInMessage = lobjMwColumn.PositionInMessage
                                        lstrTitle = ""

                                        ' A column with PositionInMessage -1 gets a string cell
                                        ' holding its own name. Otherwise the cell shares the
                                        ' security's data slot: Position 7 with PositionInMessage
                                        ' 12 makes cell (row, 7) the same object as
                                        ' MWDataArray(12). If the array has only 10 slots, the
                                        ' cell keeps the fresh empty MWData.
                                        If lstrPositionInMessage <> -1 Then
                                            If larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) Is Nothing Then
                                                larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) = New MWData
                                            End If
                                            If Not (larrMWData.Length <= Int32.Parse(lstrPositionInMessage)) Then
                                                If larrMWData(lstrPositionInMessage) Is Nothing Then
                                                    larrMWData(lstrPositionInMessage) = New MWData
                                                End If
                                                larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) = larrMWData(lstrPositionInMessage)
                                            End If
                                        Else
                                            lstrTitle = lobjMwColumn.Name
                                            larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) = New MWData(lstrTitle, Constant.GridConstants.DataType.STR)
                                        End If
                                    Next
                                End If
                            Next
                        Else
                            If lstrKey = pstrHTKeyTEM Then
                                Dim larrLegs() As MWColumn
                                Dim larrMWData() As MWData

                                larrLegs = CType(marrLegWiseCols(lintCtr2).ToArray(GetType(MWColumn)), MWColumn())
                                larrMWData = lobjMWRef.MWDataArray

                                For lintColumCounter As Int16 = 0 To larrLegs.Length - 1
                                    Dim lstrPositionInhash As String
                                    Dim lstrPositionInMessage As String
                                    Dim lstrTitle As String

                                    lobjMwColumn = larrLegs(lintColumCounter)
                                    lstrPositionInhash = lobjMwColumn.Position
                                    lstrPositionInMessage = lobjMwColumn.PositionInMessage
                                    lstrTitle = String.Empty

                                    If lstrPositionInMessage <> -1 Then
                                        If larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) Is Nothing Then
                                            larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) = New MWData
                                        End If
                                        If larrMWData.Length > Int32.Parse(lstrPositionInMessage) Then
                                            If larrMWData(lstrPositionInMessage) Is Nothing Then
                                                larrMWData(lstrPositionInMessage) = New MWData
                                            End If
                                            larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) = larrMWData(lstrPositionInMessage)
                                        End If
                                    Else
                                        lstrTitle = lobjMwColumn.Name
                                        larr2DMWData(lobjMWRow.PositionOnScreen)(lstrPositionInhash) = New MWData(lstrTitle, Constant.GridConstants.DataType.STR)
                                    End If
                                Next
                            End If
                        End If
                    Next lintCtr2
                Else
                    CommonDialog.MyMessage.Show("Please delete rows from database having row number " & lobjMWRow.PositionOnScreen & vbCrLf & "MaxLegs = " & MaxLegs & "lstrKeys.Length = " & lstrKeysTEM.Length, "", "MarketWatchHelper", CommonDialog.CustomDialogIcons.Information)
                End If
            Next

            ' Without pobjMWRef, every row in the control gets its formula cells reset. With it,
            ' only that security's rows do.
            If pobjMWRef Is Nothing Then
                larrRows = mobjMarketWatchControl.MW_Rows_Array
            Else
                llstRows = pobjMWRef.Rows
                larrRows = CType(llstRows.ToArray(GetType(MWRow)), MWRow())
            End If

            Dim lintCtr3 As Int16
            Dim lintCtr4 As Int16
            For lintCtr3 = 0 To larrRows.Length - 1
                For lintCtr4 = 0 To mFormulaCols.Count - 1
                    lobjMWColumn = CType(mFormulaCols.Item(lintCtr4), MWColumn)
                    ' The reset value "0.00" means the next evaluateRowFormulas compares against
                    ' 0.
                    larr2DMWData(larrRows(lintCtr3).PositionOnScreen)(lobjMWColumn.Position) = New MWData("0.00", Constant.GridConstants.DataType.MON)
                Next
            Next

            'MW_RowArray
            mobjMarketWatchControl.MWData_2D_Array = larr2DMWData
        Catch ex As Exception
            Throw New Exception("Error in FillCellData ", ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Repaints the cells of one security in every row it is linked to. The row's LegIDs entry
    ''' selects which leg's columns to use, and all formula columns of that row are repainted too.
    ''' The return value is the result of the last RePaintCell call made, or False if none was made.
    ''' </summary>
    Public Function PaintTick(ByRef pobjMWRef As MWRef) As Boolean
        Dim lblnDoPaint As Boolean = False
        Dim lintPosition As Int16
        Dim lintLegID As Int16 = 0
        Dim lintHashLeg As Int16
        Dim lobjMWColumn As MWColumn
        Dim lobjMWData As MWData
        Dim larrColumns() As MWColumn
        Dim lobjMWRow As MWRow
        Dim llstRows As ArrayList = pobjMWRef.Rows
        Dim lstLegIDs As ArrayList = pobjMWRef.LegIDs

        'code to paint the bid ask price
        For lintCounter As Int16 = 0 To llstRows.Count - 1
            lobjMWRow = CType(llstRows(lintCounter), MWRow)
            lintHashLeg = CType(lstLegIDs(lintCounter), Int16)
            lintPosition = lobjMWRow.PositionOnScreen
            larrColumns = CType(marrLegWiseCols(lintHashLeg).ToArray(GetType(MWColumn)), MWColumn())
            For lintCtr As Int16 = 0 To larrColumns.Length - 1
                lintLegID = larrColumns(lintCtr).Position

                lobjMWData = mobjMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegID)
                If lobjMWData IsNot Nothing Then

                    ' Number cells repaint unless both State and PreviousState are NoChange or
                    ' None, so UP after NoChange repaints and NoChange after NoChange does not.
                    ' MARKETDEPTH and PROGRESSBAR cells are skipped. STR cells repaint only while
                    ' their State is None.
                    If lobjMWData.Type <> Constant.GridConstants.DataType.STR AndAlso _
                        lobjMWData.Type <> Constant.GridConstants.DataType.MARKETDEPTH AndAlso _
                        lobjMWData.Type <> Constant.GridConstants.DataType.PROGRESSBAR Then

                        If Not ((lobjMWData.State = Constant.GridConstants.CellState.NoChange OrElse lobjMWData.State = Constant.GridConstants.CellState.None) AndAlso _
                            (lobjMWData.PreviousState = Constant.GridConstants.CellState.NoChange OrElse lobjMWData.PreviousState = Constant.GridConstants.CellState.None)) Then
                            lblnDoPaint = mobjMarketWatchControl.RePaintCell(lintPosition, lintLegID)
                        End If
                    Else
                        If lobjMWData.Type = Constant.GridConstants.DataType.STR AndAlso lobjMWData.State = Constant.GridConstants.CellState.None Then
                            lblnDoPaint = mobjMarketWatchControl.RePaintCell(lintPosition, lintLegID)
                        End If
                    End If

                End If
            Next

            For lintCtr2 As Int16 = 0 To mFormulaCols.Count - 1
                lobjMWColumn = CType(mFormulaCols(lintCtr2), MWColumn)
                lintLegID = lobjMWColumn.Position

                ' Unlike a leg cell, the formula cell is used without a Nothing check, so
                ' FillCellData must have created it first.
                lobjMWData = mobjMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegID)

                If Not ((lobjMWData.State = Constant.GridConstants.CellState.NoChange OrElse lobjMWData.State = Constant.GridConstants.CellState.None) AndAlso _
                                (lobjMWData.PreviousState = Constant.GridConstants.CellState.NoChange OrElse lobjMWData.PreviousState = Constant.GridConstants.CellState.None)) Then
                    lblnDoPaint = mobjMarketWatchControl.RePaintCell(lintPosition, lintLegID)
                End If
            Next
        Next

        Return lblnDoPaint
    End Function

    ''' <summary>
    ''' Builds one segment per linked row, joined by "~", in the form "610|Market Watch -
    ''' name|row|col,value,colour|...". Leg and formula cells add 2 to the row and 3 to the column:
    ''' PositionOnScreen 4 and Position 0 give "6" and "3,". Colour codes are 4 for UP, 3 for Down
    ''' and 1 for NoChange. A cell in state None gets nothing after its last comma. Errors are
    ''' logged, and whatever was built so far is returned.
    ''' </summary>
    Public Function GetPaintExcelMessage(ByVal pstrMWName As String, ByRef pobjMWRef As MWRef) As String
        Dim pblnforColorChange As Boolean = False
        Dim lintLegId As Int16 = 0
        Dim lintPosition As Int16 = 0

        Dim lintHashLeg As Int16
        ''---Excel Related---
        Dim larrColumns() As MWColumn
        Dim lobjMWRow As MWRow
        Dim llstRows As ArrayList
        Dim lstLegIDs As ArrayList
        Dim lsbMsgForExcelTicks As New Text.StringBuilder
        'lsbMsgForExcelTicks is initiated.. 

        Try

            llstRows = pobjMWRef.Rows
            lstLegIDs = pobjMWRef.LegIDs
            'code to paint the bid ask price
            For lintCounter As Int16 = 0 To llstRows.Count - 1
                lobjMWRow = CType(llstRows(lintCounter), MWRow)
                lintHashLeg = CType(lstLegIDs(lintCounter), Int16)
                lintPosition = lobjMWRow.PositionOnScreen
                ' The LegIDs entry at the same index as the row decides which leg's columns make
                ' up this row's segment, the same pairing PaintTick uses.
                larrColumns = CType(marrLegWiseCols(lintHashLeg).ToArray(GetType(MWColumn)), MWColumn())
                If lintCounter > 0 Then lsbMsgForExcelTicks.Append("~")
                lsbMsgForExcelTicks.Append("610")
                lsbMsgForExcelTicks.Append("|")
                lsbMsgForExcelTicks.Append("Market Watch - " & pstrMWName)
                lsbMsgForExcelTicks.Append("|")
                lsbMsgForExcelTicks.Append(lintPosition + 2)
                For lintCtr As Int16 = 0 To larrColumns.Length - 1
                    lintLegId = larrColumns(lintCtr).Position
                    lsbMsgForExcelTicks.Append("|")
                    lsbMsgForExcelTicks.Append(lintLegId + 3)
                    lsbMsgForExcelTicks.Append(",")
                    lsbMsgForExcelTicks.Append(getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).Value)
                    lsbMsgForExcelTicks.Append(",")
                    If getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).State = CellState.Up Then
                        lsbMsgForExcelTicks.Append(4)
                    ElseIf getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).State = CellState.Down Then
                        lsbMsgForExcelTicks.Append(3)
                    ElseIf getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).State = CellState.NoChange Then
                        lsbMsgForExcelTicks.Append(1)
                    End If

                Next

                ' Formula cells add 3 to their Position, as leg cells do. They use 17 for UP, 3
                ' for Down and the OLE value of black for NoChange.
                For lintCtr2 As Int16 = 0 To mFormulaCols.Count - 1
                    Dim objColumn As MWColumn = CType(mFormulaCols(lintCtr2), MWColumn)
                    lintLegId = objColumn.Position
                    lsbMsgForExcelTicks.Append("|")
                    lsbMsgForExcelTicks.Append(lintLegId + 3)
                    lsbMsgForExcelTicks.Append(",")
                    lsbMsgForExcelTicks.Append(getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).Value)
                    lsbMsgForExcelTicks.Append(",")
                    If getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).State = CellState.Up Then
                        lsbMsgForExcelTicks.Append(17)
                    ElseIf getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).State = CellState.Down Then
                        lsbMsgForExcelTicks.Append(3)
                    ElseIf getMarketWatchControl.MWData_2D_Array(lintPosition)(lintLegId).State = CellState.NoChange Then
                        lsbMsgForExcelTicks.Append(Drawing.ColorTranslator.ToOle(Drawing.Color.Black))
                    End If
                Next
            Next
        Catch ex As Exception
            Logger.WriteLog("Error while generating message for Excel Paint Tick in GetPaintExcelMessage " & ex.Message)
        End Try
        Return lsbMsgForExcelTicks.ToString()
    End Function

    ''' <summary>
    ''' Writes an integer into a worksheet cell through late binding. The cell is unlocked, set to
    ''' text format "@", given the value and locked again. The sheet is fetched from the control on
    ''' every call. An error whose message contains "The RPC server is unavailable" clears the sheet
    ''' in both the helper and the control, so later calls skip writing until a sheet is set again.
    ''' Other errors are ignored.
    ''' </summary>
    Public Sub SetExcelData(ByVal pRow As Integer, ByVal pCol As Integer, ByVal pVal As Integer)

        Try
            mSheet = mobjMarketWatchControl.getExcelWorkSheet()
            If mSheet IsNot Nothing Then
                mSheet.Cells(pRow, pCol).Locked = False
                mSheet.Cells(pRow, pCol).NumberFormat = "@"
                mSheet.Cells(pRow, pCol).Value = pVal
                mSheet.Cells(pRow, pCol).Locked = True
            End If
        Catch ex As Exception
            If ex.Message.ToString.Contains("The RPC server is unavailable") Then
                mSheet = Nothing
                mobjMarketWatchControl.setExcelWorkSheet(mSheet)
            End If
        End Try

    End Sub

#Region "InitializeCellData"
    ''' <summary>
    ''' Resizes the 2D cell array to the control's MaxRow by MaxCol and keeps existing cells.
    ''' Growing from 2 to 3 rows gives row 2 a new array of MaxCol empty slots, shrinking cuts rows
    ''' off, and a MaxRow of 0 gives an empty array.
    ''' </summary>
    Public Sub InitializeCellData()

        Dim lintMaxRow As Int16 = CType(mobjMarketWatchControl.MaxRow, Int16)
        Dim lintMaxCol As Int16 = CType(mobjMarketWatchControl.MaxCol, Int16)
        Dim larr2DMWData()() As MWData = mobjMarketWatchControl.MWData_2D_Array

        ReDim Preserve larr2DMWData(0 To lintMaxRow - 1)
        For lintCtr As Int16 = 0 To lintMaxRow - 1
            ReDim Preserve larr2DMWData(lintCtr)(0 To lintMaxCol - 1)
        Next
        mobjMarketWatchControl.MWData_2D_Array = larr2DMWData

    End Sub

#End Region

    ''' <summary>
    ''' Applies the colours and font parsed from the first line of the colour file. Returns True
    ''' only when they are applied. A missing file, an empty or blank first line, or any error
    ''' returns False. Errors, including the rethrown parse error, are logged, and the reader is
    ''' closed in Finally.
    ''' </summary>
    Public Function LoadUserSelectedColors() As Boolean
        Dim lStreamReaderForColors As IO.StreamReader = Nothing
        Dim lstrTemp As String
        Dim clsColors As clsReadColors

        Try


            'check if file exists
            If IO.File.Exists(mstrMWColorFilePath) = False Then
                Return False
            End If



            lStreamReaderForColors = New IO.StreamReader(mstrMWColorFilePath)

            lstrTemp = lStreamReaderForColors.ReadLine
            If lstrTemp Is Nothing = False Then
                If lstrTemp.Trim <> "" Then
                    Try

                        clsColors = New clsReadColors(lstrTemp)
                        mobjMarketWatchControl.RowSelectBGColor = clsColors.RowSelectBGColor
                        mobjMarketWatchControl.CellSelectBGColor = clsColors.CellSelectColor
                        ' The grid background colour is used for both BackColor and GridBGColor.
                        mobjMarketWatchControl.BackColor = clsColors.GridBGColor
                        mobjMarketWatchControl.GridBGColor = clsColors.GridBGColor
                        mobjMarketWatchControl.GridFGColor = clsColors.GridFGColor
                        mobjMarketWatchControl.CellUpFillBGColor = clsColors.CellUpFillBGColor
                        mobjMarketWatchControl.CellUpBorderBGColor = clsColors.CellUpBorderBGColor
                        mobjMarketWatchControl.CellUpFillFGColor = clsColors.CellUpFillFGColor
                        mobjMarketWatchControl.CellUpBorderFGColor = clsColors.CellUpBorderFGColor
                        mobjMarketWatchControl.CellUpFontColor = clsColors.CellUpFontColor
                        mobjMarketWatchControl.CellDownFillFGColor = clsColors.CellDownFillFGColor
                        mobjMarketWatchControl.CellDownBorderFGColor = clsColors.CellDownBorderFGColor
                        mobjMarketWatchControl.CellDownFillBGColor = clsColors.CellDownFillBGColor
                        mobjMarketWatchControl.CellDownBorderBGColor = clsColors.CellDownBorderBGColor
                        mobjMarketWatchControl.CellDownFontColor = clsColors.CellDownFontColor
                        mobjMarketWatchControl.CellNochangeFillBGColor = clsColors.CellNochangeFillBGColor
                        mobjMarketWatchControl.CellNochangeBorderBGColor = clsColors.CellNochangeBorderBGColor
                        mobjMarketWatchControl.CellNochangeFillFGColor = clsColors.CellNochangeFillFGColor
                        mobjMarketWatchControl.CellNochangeBorderFGColor = clsColors.CellNochangeBorderFGColor
                        mobjMarketWatchControl.CellNoChangeFontColor = clsColors.CellNoChangeFontColor
                        mobjMarketWatchControl.GridFont = clsColors.GridFont
                        mobjMarketWatchControl.GridLinesColor = clsColors.GridLinesColor
                        Return True
                    Catch ex As Exception
                        Throw New Exception("Error Reading Color Defaults : " & ex.Message)
                    End Try
                End If
            End If

        Catch ex As Exception
            Logger.WriteLog("Error in LoadUserSelectedColor " & ex.Message.ToString())
        Finally
            If lStreamReaderForColors IsNot Nothing Then
                lStreamReaderForColors.Close()
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Shows the given text in an error dialog.
    ''' </summary>
    Public Shared Sub AddRowErrorOccured(ByVal pStrError As String)
        CommonDialog.MyMessage.Show(pStrError, "", "Error While Add Row", CommonDialog.CustomDialogIcons.CriticalError)
    End Sub
    ''' <summary>
    ''' Builds the key as token^exchange^market, in that order.
    ''' </summary>
    Public Function getPrice(ByVal PintExchange As Integer, ByVal PintMarket As Integer, ByVal PintToken As Integer, ByVal pblnIsBuy As Boolean) As Double
        Dim larrKey As String = PintToken & "^" & PintExchange & "^" & PintMarket
        Dim ldblPrice As Double = 0
        ldblPrice = getPrice(larrKey, pblnIsBuy)
        Return ldblPrice
    End Function

    ''' <summary>
    ''' Returns 0 when the table is empty, because "0.00" converts to 0.0. A key that is missing
    ''' from a non-empty table reaches the end without Return, so the default of 0 is returned.
    ''' Errors are rethrown with an added message.
    ''' </summary>
    Public Function getPrice(ByVal pstrKeyEMT As String, ByVal pblnIsBuy As Boolean) As Double
        Dim lobjMWRef As MWRef
        Try
            If mDatahash.Count > 0 Then
                lobjMWRef = mDatahash.Item(pstrKeyEMT)
                If Not IsNothing(lobjMWRef) Then
                    Return lobjMWRef.getPrice(pblnIsBuy)
                End If
            Else
                Return "0.00"
            End If
        Catch ex As Exception
            Throw New Exception("Error in getPrice:", ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the selected row's key that matches the exchange and market. When no key matches,
    ''' Nothing is looked up, which throws if the table is not empty.
    ''' </summary>
    Public Function getPriceOfCurrentRow(ByVal pintExchange As Integer, ByVal pintMarket As Integer, ByVal pblnIsBuy As Boolean) As Double
        Return getPrice(getCurrentKey(pintExchange, pintMarket), pblnIsBuy)
    End Function

    ''' <summary>
    ''' Builds the key as token^exchange^market, the same order as getPrice.
    ''' </summary>
    Public Function getQuantity(ByVal PintExchange As Integer, ByVal PintMarket As Integer, ByVal PintToken As Integer, ByVal pblnIsBuy As Boolean) As Integer
        Dim larrKeys As String = PintToken & "^" & PintExchange & "^" & PintMarket
        Dim lintQuantity As Integer = 0
        lintQuantity = getQuantity(larrKeys, pblnIsBuy)
        Return lintQuantity
    End Function

    ''' <summary>
    ''' Returns 0 when the table is empty or the key is missing. Errors are rethrown with an added
    ''' message.
    ''' </summary>
    Public Function getQuantity(ByVal pstrKeyEMT As String, ByVal pblnIsBuy As Boolean) As Integer
        Dim lintQuantity As Integer = 0
        Dim lobjMWRef As MWRef
        Try
            If mDatahash.Count > 0 Then
                lobjMWRef = mDatahash.Item(pstrKeyEMT)
                If Not IsNothing(lobjMWRef) Then
                    lintQuantity = lobjMWRef.getQuantity(pblnIsBuy)
                Else
                    Return lintQuantity
                End If
            Else
                Return lintQuantity
            End If
        Catch ex As Exception
            Throw New Exception("Error in GetQuentity :", ex)
        End Try
        Return lintQuantity
    End Function

    Public Function getQuantityOfCurrentRow(pintExchange As Integer, pintMarket As Integer, ByVal pblnIsBuy As Boolean) As Integer
        Return getQuantity(getCurrentKey(pintExchange, pintMarket), pblnIsBuy)
    End Function

    ''' <summary>
    ''' Splits each key of the selected row on "^" and returns the first key whose exchange (part 1)
    ''' and market (part 2) match. For keys "101^1^2" and "205^1^3" with exchange 1 and market 3, it
    ''' returns "205^1^3". Returns Nothing when nothing matches or no row is selected.
    ''' </summary>
    Public Function getCurrentKey(ByVal pintExchange As Integer, ByVal pintMarket As Integer) As String
        Dim larrKeys() As String = getCurrentKeys()
        If IsNothing(larrKeys) Then
            Return Nothing
        End If
        Dim larrtemp() As String
        For lintCounter As Int16 = 0 To larrKeys.Length - 1
            larrtemp = Split(larrKeys(lintCounter), "^")
            If larrtemp(1) = pintExchange And larrtemp(2) = pintMarket Then
                Return larrKeys(lintCounter)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' CurRow is used directly as an index into MW_Rows_Array. Nothing is returned when there is no
    ''' control, the row is negative, the row array is empty, or the slot is Nothing.
    ''' </summary>
    Public Function getCurrentKeys() As String()
        Dim lintCurrentRow As Integer
        Dim lobjRowObj As MWRow
        Dim larrKeys() As String

        If Not mobjMarketWatchControl Is Nothing Then
            lintCurrentRow = mobjMarketWatchControl.CurRow
        Else
            Return Nothing
        End If

        If lintCurrentRow < 0 Then
            Return Nothing
        End If
        If mobjMarketWatchControl.MW_Rows_Array Is Nothing OrElse mobjMarketWatchControl.MW_Rows_Array.Length = 0 Then
            Return Nothing
        End If

        lobjRowObj = mobjMarketWatchControl.MW_Rows_Array(lintCurrentRow)
        If lobjRowObj Is Nothing Then

            Return Nothing
        End If

        larrKeys = lobjRowObj.KeysTEM
        Return larrKeys

    End Function

    ''' <summary>
    ''' Returns Nothing with no control. With no rows, the integer -1 is returned as the string
    ''' "-1". Otherwise the control supplies the key.
    ''' </summary>
    Public Function getCurrentlySelectedLegsKey() As String

        If mobjMarketWatchControl Is Nothing Then
            Return Nothing
        ElseIf mobjMarketWatchControl.MaxRow = 0 Then
            Return -1
        End If
        Dim larrKeys As String = ""

        larrKeys = mobjMarketWatchControl.GetCurrentKey()

        Return larrKeys
    End Function

    ''' <summary>
    ''' Part 0 of each key goes through CInt and back to a string, so leading zeros are dropped:
    ''' "00123^1^2" gives "123".
    ''' </summary>
    Public Function getCurrentTokens() As String()
        Dim larrKeys() As String = getCurrentKeys()
        Dim larrTokens() As String = Nothing
        Dim larrtemp() As String = Nothing

        If IsNothing(larrKeys) Then Return Nothing

        ReDim larrTokens(0 To larrKeys.Length - 1)
        For lintCounter As Int16 = 0 To larrKeys.Length - 1
            larrtemp = Split(larrKeys(lintCounter), "^")
            larrTokens(lintCounter) = CInt(larrtemp(0)).ToString()
        Next
        Return larrTokens

    End Function

    ''' <summary>
    ''' Returning Nothing from an Integer function gives 0, so 0 means no selected row or no key
    ''' with a matching exchange and market.
    ''' </summary>
    Public Function getCurrentToken(ByVal pintExchange As Integer, ByVal pintMarket As Integer) As Integer
        Dim larrKeys() As String = getCurrentKeys()
        If IsNothing(larrKeys) Then
            Return Nothing
        End If
        Dim larrtemp() As String = Nothing
        For lintCounter As Int16 = 0 To larrKeys.Length - 1
            larrtemp = Split(larrKeys(lintCounter), "^")
            If larrtemp(1) = pintExchange And larrtemp(2) = pintMarket Then
                Return CInt(larrtemp(0))
            End If
        Next
        Return Nothing
    End Function

#Region "ExcelRelated"

    ''' <summary>
    ''' The sheet is stored in the control and read back, so the helper holds whatever the control
    ''' keeps.
    ''' </summary>
    Public Sub setExcelWorkSheet(ByRef pSheet As Object)
        mobjMarketWatchControl.setExcelWorkSheet(pSheet)
        mSheet = mobjMarketWatchControl.getExcelWorkSheet()
    End Sub

    Public Function getExcelWorkSheet() As Object
        Return mSheet
    End Function

    ''' <summary>
    ''' The same store-and-read-back as setExcelWorkSheet, applied to the Excel application object.
    ''' </summary>
    Public Sub setExcelApplication(ByRef pExcel As Object)
        mobjMarketWatchControl.setExcelApplication(pExcel)
        mExcel = mobjMarketWatchControl.getExcelApplication()
    End Sub

    Public Function getExcelApplication() As Object
        Return mExcel
    End Function

#End Region

End Class
