''' <summary>
''' Describes one grid column: its caption, .NET data type, display format, alignment and flags for
''' visibility, editing, totals and sorting. A descriptor is built either from a gridColType, which
''' SetColType turns into a data type, format and alignment, or from a Type and format string given
''' directly. In both cases an optional colOption bit mask is then applied by SetColOption. The many
''' alias names in gridColType share numeric values with the base t-types, so an alias selects the
''' same case in SetColType as its base type.
''' </summary>
Public Class cGridColDesc
    Public Caption As String = "Caption"
    Public DataType As Type
    Public Format As String = ""
    Public Visible As Boolean = True
    Public AllowEdit As Boolean
    Public HasTotal As Boolean
    Public AllowSorting As Boolean = True

    ''' <summary>
    ''' Each alias is only a second name for a base value. Money equals 3, the same as tMoney, so
    ''' ColType read back after SetColType(Money) is tMoney and cannot show which name the caller
    ''' used.
    ''' </summary>
    Public Enum gridColType
        UNDEF = 0
        tInteger = 1
        tString = 2
        tMoney = 3
        tMoneyPrecis = 4
        tPercent = 5
        tDecimal = 6
        tSelector = 7
        tShortDate = 8
        tDate = 9
        tBoolean = 10
        tDateTime = 11
        tLong = 12
        tCheck = 13
        tTime = 14
        tError = 15
        tQuantite = 16
        ' Names used by the base grid forms for the same types.
        SelectColumn = tSelector
        ImageMapCheck = tCheck
        ImageMapError = tError
        wTextBox = tString
        wLabel = tString
        wNumeric = tDecimal
        ' Names used by the other parts for the same types.
        BooleanYN = tBoolean
        CheckBox = tSelector
        LongNum = tLong
        StringText = tString
        [String] = tString
        str = tString
        flat = tString
        typeString = tString
        gridFieldString = tString
        stringColumn = tString
        [Decimal] = tDecimal
        DecimalNum = tDecimal
        Numeric = tInteger
        typeNumericText = tInteger
        gridFieldId = tInteger
        excluded_column = tInteger
        Money = tMoney
        amount = tMoney
        MoneyDec = tMoneyPrecis
        typeBoolean = tBoolean
        bool = tBoolean
        gridFieldBool = tSelector
        pct = tPercent
        dat = tShortDate
        DateH = tDateTime
        DateHrMn = tDateTime
        DateHrMnNullable = tDateTime
        gridFieldDateTime = tDateTime
        DateColumn = tDateTime
        idrec = tInteger
        Number = tInteger
        Text = tString
        Check = SelectColumn
        gcTInteger = tInteger
        gNumber = tInteger
        rowCount = tInteger
        num = tInteger
        gcTString = tString
        gString = tString
        gcTDouble = tDecimal
        floatCol = tDecimal
        gcPDouble = tPercent
        gcPercent = tPercent
        gPercent = tPercent
        gPercentEvol = tPercent
        percent = tPercent
        gMoney = tMoney
        ColCheck = SelectColumn
        ckType = SelectColumn
        gJrbBool = SelectColumn
        ColText = tString
        StringType = tString
        strType = tString
        gStr = tString
        gridString = tString
        ColHidden = tInteger
        hideType = tInteger
        gInt = tInteger
        gridInteger = tInteger
        [Integer] = tInteger
        NoEdit = tInteger
        intType = tInteger
        ColDate = tShortDate
        dateType = tShortDate
        gDat = tShortDate
        ShortDate = tShortDate
        DateTime = tDateTime
        dateTimeType = tDateTime
        gridDateTime = tDateTime
        ColNumber2Dec = tMoney
        moneyType = tMoney
        gMon = tMoney
        Currency = tMoney
        PriceType = tMoney
        gridDouble = tMoney
        ColBoolean = tBoolean
        withEchType = tBoolean
        gEch = tBoolean
        DecimalType = tDecimal
        gDec0 = tDecimal
        Quantity = tQuantite
        ratioType = tPercent
        intCol = tInteger
        column_long = tInteger
        gclTypeNum = tInteger
        column_string = tString
        gclTypeText = tString
        column_date = tShortDate
        dt = tShortDate
        column_decimal = tDecimal
        gclTypeNumN = tDecimal
        column_qte = tQuantite
        gclPrice = tMoney
        Pourc = tPercent
        column_bool = tBoolean
        chkCol = tBoolean
        chkbool = tSelector
        column_sel = tSelector
        gclTypeCheck = tSelector
        ' Hidden columns (their colOption hides them).
        noCol = UNDEF
        hiddenField = UNDEF
        none = UNDEF
        transparent = UNDEF
        image = UNDEF
        id = tLong
        Long2 = tLong
        [Long] = tLong
        qty = tQuantite
        discount = tPercent
        colpercent = tPercent
        Curr = tMoney
        grid_ColMoney = tMoney
        colprice = tMoney
        FloatNumber = tDecimal
        Coef = tDecimal
        Dec = tDecimal
        gcDecimal = tDecimal
        grid_ColInt = tInteger
        Int = tInteger
        colint = tInteger
        gcNumber = tInteger
        grid_ColText = tString
        gcText = tString
        code = tString
        [group] = tString
        gcDate = tShortDate
        Datet = tShortDate
    End Enum

    ''' <summary>
    ''' The option bits of the constructors' colOption (see SetColOption).
    ''' </summary>
    <Flags()>
    Public Enum gridColModifier
        ''' <summary>
        ''' Bit values match the literal masks tested in SetColOption; combine them with Or, e.g.
        ''' Hidden Or Edit gives 5.
        ''' </summary>
        Hidden = 1
        Total = 2
        Edit = 4
        NoSort = 8
    End Enum

    ''' <summary>
    ''' Stays UNDEF for descriptors built from a Type, since only SetColType writes it.
    ''' </summary>
    Private _colType As gridColType = gridColType.UNDEF
    ''' <summary>
    ''' Only SetColType changes this, for the two money types and tBoolean. Other types keep the
    ''' value already held, so a second SetColType call can leave an alignment from the earlier
    ''' type.
    ''' </summary>
    Public TextAlign As C1.Win.C1FlexGrid.TextAlignEnum = 0 'LeftTop

    Public ReadOnly Property ColType() As gridColType
        Get
            Return _colType
        End Get
    End Property


    ''' <summary>
    ''' The shorter constructors forward with colOption 0, so no bit is applied and the field
    ''' defaults remain: visible, sortable, not editable, no total.
    ''' </summary>
    Public Sub New(ByVal caption As String)
        Me.new(caption, gridColType.UNDEF, 0)
    End Sub

    Public Sub New(ByVal caption As String, ByVal colType As gridColType)
        Me.new(caption, colType, 0)
    End Sub

    Public Sub New(ByVal caption As String, ByVal colType As gridColType, ByVal colOption As Integer)
        Me.Caption = caption
        SetColType(colType)
        ' An Integer used as a condition is True when non-zero, so SetColOption runs only when at
        ' least one bit is set.
        If colOption Then SetColOption(colOption)
    End Sub

    Public Sub New(ByVal caption As String, ByVal dataType As Type)
        Me.new(caption, dataType, "", 0)
    End Sub

    Public Sub New(ByVal caption As String, ByVal dataType As Type, ByVal format As String)
        Me.new(caption, dataType, format, 0)
    End Sub

    ''' <summary>
    ''' Takes the type and format as given and never calls SetColType, so ColType stays UNDEF and
    ''' TextAlign keeps its default.
    ''' </summary>
    Public Sub New(ByVal caption As String, ByVal dataType As Type, ByVal format As String, ByVal colOption As Integer)
        Me.Caption = caption
        Me.DataType = dataType
        Me.Format = format
        If colOption Then SetColOption(colOption)
    End Sub

    ''' <summary>
    ''' Sets DataType for every listed type but Format only for some. UNDEF, tLong, tInteger, tCheck
    ''' and tError keep the Format already held, which is "" for a fresh descriptor.
    ''' </summary>
    Public Sub SetColType(ByVal colType As gridColType)
        _colType = colType
        Select Case colType
            Case gridColType.UNDEF
                DataType = GetType(System.Object)
            Case gridColType.tLong
                DataType = GetType(Long)
            Case gridColType.tInteger
                DataType = GetType(Integer)
            Case gridColType.tString
                DataType = GetType(String)
                Format = Nothing
            Case gridColType.tMoney
                DataType = GetType(Double)
                TextAlign = 7 'TextAlign.RightCenter
                ' Standard .NET currency format using the current culture's symbol; c3 below
                ' forces three decimals.
                Format = "c"
            Case gridColType.tMoneyPrecis
                DataType = GetType(Double)
                TextAlign = 7 'TextAlign.RightCenter
                Format = "c3"
            Case gridColType.tPercent
                DataType = GetType(Double)
                ' The p format multiplies by 100, so values are stored as fractions: 0.15 shows as
                ' 15 % in the culture's layout.
                Format = "p"
            Case gridColType.tDecimal
                DataType = GetType(Double)
                ' Two fixed decimals with group separators: 1234.5 shows as 1,234.50 in an English
                ' culture.
                Format = "#,##0.00"
            Case gridColType.tSelector
                DataType = GetType(Boolean)
                Format = ""
            Case gridColType.tShortDate
                DataType = GetType(DateTime)
                Format = My.Resources.FormatDateCourte
            Case gridColType.tDate
                DataType = GetType(DateTime)
                Format = My.Resources.FormatDateJour
            Case gridColType.tDateTime
                DataType = GetType(DateTime)
                Format = My.Resources.FormatDateHeureAnnee2Chiffres
            Case gridColType.tTime
                DataType = GetType(DateTime)
                Format = My.Resources.FormatHeure
            Case gridColType.tBoolean
                DataType = GetType(Boolean)
                Format = "X;"
                TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            Case gridColType.tCheck
                DataType = GetType(Object)
            Case gridColType.tError
                DataType = GetType(Object)
            ' Type and format come from global options. An exception stops the assignments where
            ' it occurs and is dropped, so DataType may stay as it was, which is Nothing for a
            ' fresh descriptor.
            Case gridColType.tQuantite
                Try
                    DataType = gGlobalOptions.QttType
                    Format = gGlobalOptions.QttStringFormat
                Catch ex As Exception

                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Tests the same bits as gridColModifier: 6 gives an editable column with a total. It only
    ''' sets flags and never clears them.
    ''' </summary>
    Private Sub SetColOption(ByVal colOption As Integer)
        If colOption And 1 Then Visible = False
        If colOption And 8 Then AllowSorting = False
        If colOption And 2 Then HasTotal = True
        If colOption And 4 Then AllowEdit = True
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return Caption
        End Get
    End Property
End Class
