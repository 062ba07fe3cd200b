' Builds and reads the screen-definition strings for this form. Each definition is one
' comma-separated string held in a property of mXml画面定義. subXML_NoFile fills every property with
' default rows and serializes the object to mstrXml画面定義_File in Shift_JIS. subXml_to_項目Data splits
' each row on commas and hands the pieces to per-kind converters, which copy fields by position
' into the global arrays gudt項目Data, gudtチェックボックス項目Data and gudtラジオボックス項目Data. Because every field
' is read by index, the number and order of commas in each row is the contract between the two
' halves.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class mFrmMT2163
    Inherits System.Windows.Forms.Form
#Region "XML定義クラス"

    ''' <summary>
    ''' Overwrites every definition property with built-in defaults, then saves the whole object, so
    ''' any values already in mXml画面定義 are replaced.
    ''' </summary>
    Private Sub subXML_NoFile()

        'タイトル情報
        Me.mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The Xml名称 row above is a column legend, not a definition: element k of each item row
        ' lines up with the k-th name there (Dummy at 0, Name at 1, Flag at 2, Key at 3, PosX at
        ' 4, and so on to Meno2 at 18). Adding or dropping a comma in any row shifts every later
        ' field.
        Me.mXml画面定義.Xmlタイトル = "Dummy,           ,0002,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,日別店舗月間会計表　　　　　　             　       　   ,                  ,"
        '入力項目
        Me.mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        Me.mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0174,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        Me.mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0000,001,0220,0202,0000,0000,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"

        Me.mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0224,0003,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0224,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0274,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        Me.mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0365,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        '20181126 changed start --------------------------------------'
        Me.mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        'changed end ----------------------------------------------'
        Me.mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        Me.mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        Me.mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0270,0256,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Here InitFrom is stored as 70 and InitTo as 90, with a 2-byte NnsMaxByte, rather than
        ' the 0-to-all-nines range the other rows use.
        Me.mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        Me.mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0270,0256,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        Me.mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' This row's InitFrom is spaces and its InitTo is a run of letters, so the range here is
        ' text rather than zero-padded digits; 品番, カラー, サイズ and シーズン all carry Key 021.
        Me.mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        Me.mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        Me.mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        Me.mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        '20171212 added start'
        Me.mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        ' The four 年月日 rows differ only in label, PosY and Order; 仕入期間 is the only one with Order
        ' 00001.
        Me.mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        Me.mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        '20171212 added end'

        Me.mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        ' Check-box rows use a different layout from item rows: Dummy, Flag, group name, X, Y,
        ' width, height, then eight groups of flag, X, Y and caption, 39 fields in all before the
        ' trailing comma.
        Me.mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' The full-width space before Dummy does no harm because element 0 is never read by the
        ' converters.
        Me.mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        Me.mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        Me.mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        ' Header rows have no fixed length; only the non-empty names near the front of each row
        ' carry content.
        Me.mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗,部門,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーB = "Dummy,日付,曜日,天候,客数,総売上,値引,返品,売上金額,消費税,税込売上,その他,入金,支払,加算Ｐ:,還元Ｐ:,調整Ｐ:,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' The printer field is written blank here; subXml_to_項目Data copies whatever this property
        ' holds into gstrPrinterNm.
        Me.mXml画面定義.Xmlプリンター = ""

        'XMLファイル書き込み
        Dim stwData As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' The StreamWriter was opened with append set to False, so an existing file at
        ' mstrXml画面定義_File is replaced, not extended.
        serializer.Serialize(stwData, mXml画面定義)
        ' Close flushes the buffered XML to disk; the file is incomplete until this runs.
        stwData.Close()

    End Sub

    ''' <summary>
    ''' Expands the loaded definition object into the global arrays. It reads mXml画面定義 as it stands,
    ''' so that object must already be populated before this runs. The slot each row lands in is
    ''' fixed by the call order below, not by anything inside the row.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        'タイトル
        gudt項目Data(0).mintHome = 14
        Dim strHome() As String
        strHome = Split(mXml画面定義.Xmlタイトル, ",")
        ' Split keeps the trailing empty element after the final comma, so each item row yields
        ' one more element than it has fields.
        sub各項目定義変換処理(strHome, 0)

        'パラメータ
        strHome = Split(mXml画面定義.Xml店舗, ",")
        ' Slot numbers are independent of the Key column: 担当者 goes to slot 11 with Key 011, but
        ' クラス goes to slot 12 with Key 009, and 得意先 to slot 10 with Key 012.
        sub各項目定義変換処理(strHome, 1)

        strHome = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strHome, 2)

        strHome = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strHome, 3)

        strHome = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strHome, 4)

        strHome = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strHome, 5)

        strHome = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strHome, 6)

        strHome = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strHome, 7)

        strHome = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strHome, 8)

        strHome = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strHome, 9)

        strHome = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strHome, 10)

        strHome = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strHome, 11)

        strHome = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strHome, 12)

        strHome = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strHome, 13)

        strHome = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strHome, 14)

        strHome = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strHome, 15)

        strHome = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strHome, 16)

        strHome = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strHome, 17)

        strHome = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strHome, 18)

        strHome = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strHome, 19)
        '20171213 changed start'
        strHome = Split(mXml画面定義.Xml年月日, ",")
        ' Slots 20 to 23 hold the four 年月日 period rows in the same order they are defined in
        ' subXML_NoFile.
        sub各項目定義変換処理(strHome, 20)

        strHome = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strHome, 21)

        strHome = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strHome, 22)

        strHome = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strHome, 23)
        '20171213 changed end'

        strHome = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check boxes and radio groups are numbered from 1, so slot 0 of those arrays is not
        ' filled here.
        subチェックボックス定義変換処理(strHome, 1)
        strHome = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strHome, 2)

        strHome = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strHome, 1)
        strHome = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strHome, 2)
        strHome = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strHome, 3)

        strHome = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header rows A to D go to header slots 1 to 4.
        sub帳票ヘッダー項目定義変換処理(strHome, 1)

        strHome = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strHome, 2)

        strHome = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strHome, 3)

        strHome = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strHome, 4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand is split the same way as the definition rows, but its text does not come
        ' from mXml画面定義.
        strHome = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strHome)

    End Sub

    ''' <summary>
    ''' Copies one split check-box row into gudtチェックボックス項目Data(intI) by fixed position. Example with
    ''' Xmlチェック1: Flag 1, group name プリント店舗, X 220, Y 410, width 590, height 62 (CInt("062") gives
    ''' 62), then box 1 is enabled (CBool("1") is True) at 152,24 with caption 個別店舗, and box 2 is
    ''' off (CBool("0") is False) at 388,24.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudtチェックボックス項目Data(intI).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intI).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(intI).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(intI).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(intI).mintSizeHeight = CInt(strData(6))
        ' Under Option Strict Off, CBool and CInt parse the text; "1" and "0" become True and
        ' False, but text that is neither numeric nor True/False throws InvalidCastException, as
        ' does a blank numeric field.
        gudtチェックボックス項目Data(intI).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(intI).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(intI).mintchkNm1_Y = CInt(strData(9))
        ' Captions are trimmed of padding, while the group name at element 2 is stored untrimmed,
        ' keeping any spaces written after it in the row.
        gudtチェックボックス項目Data(intI).mstrchkNm1 = strData(10).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(intI).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(intI).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(intI).mstrchkNm2 = strData(14).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(intI).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(intI).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(intI).mstrchkNm3 = strData(18).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(intI).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(intI).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(intI).mstrchkNm4 = strData(22).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(intI).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(intI).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(intI).mstrchkNm5 = strData(26).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(intI).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(intI).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(intI).mstrchkNm6 = strData(30).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(intI).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(intI).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(intI).mstrchkNm7 = strData(34).Trim
        gudtチェックボックス項目Data(intI).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(intI).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(intI).mintchkNm8_Y = CInt(strData(37))
        ' Element 38 is the last one read, so a row with fewer than 39 elements throws
        ' IndexOutOfRangeException partway through, leaving this slot only partly updated; the
        ' empty element after the trailing comma is ignored.
        gudtチェックボックス項目Data(intI).mstrchkNm8 = strData(38).Trim
    End Sub

    ''' <summary>
    ''' Same positional layout as the check-box converter, but writes to gudtラジオボックス項目Data. Example
    ''' with Xmlラジオ2: group 期間指定 at 30,114, size 220 by 300, options 1 to 6 enabled at X 60 with Y
    ''' from 40 to 240 in steps of 40, and options 7 and 8 off because their flags are 0.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudtラジオボックス項目Data(intI).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intI).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(intI).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(intI).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(intI).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(intI).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(intI).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(intI).mintchkNm1_Y = CInt(strData(9))
        ' Option captions such as 日 次 keep their inner spaces; Trim removes only the padding at
        ' the ends.
        gudtラジオボックス項目Data(intI).mstrchkNm1 = strData(10).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(intI).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(intI).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(intI).mstrchkNm2 = strData(14).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(intI).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(intI).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(intI).mstrchkNm3 = strData(18).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(intI).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(intI).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(intI).mstrchkNm4 = strData(22).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(intI).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(intI).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(intI).mstrchkNm5 = strData(26).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(intI).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(intI).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(intI).mstrchkNm6 = strData(30).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(intI).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(intI).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(intI).mstrchkNm7 = strData(34).Trim
        gudtラジオボックス項目Data(intI).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(intI).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(intI).mintchkNm8_Y = CInt(strData(37))
        ' The last option reads element 38, so radio rows need the same 39 fields as check-box
        ' rows.
        gudtラジオボックス項目Data(intI).mstrchkNm8 = strData(38).Trim
    End Sub
#End Region

End Class
