Imports System.IO
Imports Mono.Data.Sqlite
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

''' <summary>
''' The BLL on a fresh database per test: src/App_Data/schema.sql run into cas.db of a temp folder,
''' which becomes |DataDirectory| of the connection string in Tests.dll.config (tests/App.config).
''' </summary>
Public Class CoreTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own random folder, so no two tests share a database file.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' The BLL is built before the constructor body sets DataDirectory, so anything it reads while
    ''' being constructed cannot yet see this test's database.
    ''' </summary>
    Private ReadOnly _bll As New IPAdmissionBLL()

    Public Sub New()
        Directory.CreateDirectory(_dir)
        ' This is what the |DataDirectory| part of the configured connection string resolves to,
        ' so the BLL opens cas.db in this test's folder.
        AppDomain.CurrentDomain.SetData("DataDirectory", _dir)
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the output folder until one holds src/App_Data/schema.sql; with no such
        ' folder GetDirectoryName ends at Nothing and Path.Combine throws.
        Do Until File.Exists(Path.Combine(root, "src/App_Data/schema.sql"))
            root = Path.GetDirectoryName(root)
        Loop
        Sql(File.ReadAllText(Path.Combine(root, "src/App_Data/schema.sql")))
        ' Seeds the least the tests need: a female patient, an admission with no discharge
        ' recorded, one bank and one swipe machine of that bank.
        Sql("INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptn_yearage) VALUES ('P1', 'Asha', 'F', 40);
             INSERT INTO ip_admission (ip_no, pt_no, ho_code, rmc_alias, bdc_no, ipd_date) VALUES ('IP1', 'P1', '01', 'R1', 'B1', '2025-03-31 09:00:00');
             INSERT INTO bank VALUES ('B1', 'City Bank');
             INSERT INTO swipe_machine VALUES ('M1', 'Front desk', 'B1');")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections can keep cas.db open, which would stop the folder from being deleted.
        SqliteConnection.ClearAllPools()
        Directory.Delete(_dir, True)
    End Sub

    Private Sub Sql(ByVal text As String)
        ' Opens its own connection to the same file the BLL uses, so setup and checks can go round
        ' the BLL.
        Using con As New SqliteConnection("Data Source=" & Path.Combine(_dir, "cas.db")), cmd As New SqliteCommand(text, con)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Save(ByVal amount As Decimal, ByVal time As String, Optional ByVal counter As String = "1") As IPAdvanceDTO
        ' Numbers are asked for just before saving, so each call takes the next serial and the
        ' next advance number of its counter.
        Dim dto As New IPAdvanceDTO With {.SLNO = _bll.GetAdvSlNo(2025, "01"), .AdvNO = _bll.GetAdvNo(counter), .AdvDate = time,
            .FinYear = "2526", .MH_CODE = "01", .CN_CODE = counter, .US_CODE = "U01", .PT_NO = "P1", .IPNO = "IP1",
            .CashAmount = amount, .TotAdvAmount = amount, .ARN_NEFT = "", .bp_code = "0", .ARC_HOSBKCCODE = "0", .ARC_DISBILLONLY = "N"}
        ' Mode S saves a new entry; success comes back as the string "True".
        Assert.Equal("True", _bll.SaveAdvanceEntry(dto, New ApplogDto(), "S"))
        Return dto
    End Function

    <Fact>
    Public Sub SavedAdvanceMovesNumbersOnAndLoadsBack()
        Assert.Equal("1", _bll.GetAdvNo("1"))
        ' The serial joins the hospital code, the year and a six-digit sequence: 01, 2025 and
        ' 000001.
        Assert.Equal("012025000001", _bll.GetAdvSlNo(2025, "01"))
        Dim dto As New IPAdvanceDTO With {.SLNO = "012025000001", .AdvNO = "1", .AdvDate = "01/04/2025 03:30:05 pm", .MH_CODE = "01",
            .CN_CODE = "1", .US_CODE = "U01", .PT_NO = "P1", .IPNO = "IP1", .CardAmount = 500, .CardNo = "4111", .sw_code = "M1",
            .CardExpDate = #12/31/2027#, .ARC_HOSBKCCODE = "0", .bp_code = "0", .ARN_NEFT = "1,000.00", .ARD_NEFTDATE = #4/1/2025#,
            .TotAdvAmount = 1500}
        Assert.Equal("True", _bll.SaveAdvanceEntry(dto, New ApplogDto(), "S"))
        ' The save moves only counter 1 on, to 2; counter 2 still starts at 1, and the serial
        ' sequence moves to 000002.
        Assert.Equal("2", _bll.GetAdvNo("1"))
        Assert.Equal("1", _bll.GetAdvNo("2"))
        Assert.Equal("012025000002", _bll.GetAdvSlNo(2025, "01"))

        Dim row As DataRow = _bll.AdvanceDetails("012025000001").Rows(0)
        ' Date-times come back as dd/MM/yyyy hh:mm:ss tt text, expiry and NEFT dates as the date
        ' alone, and an unset cheque date as an empty string.
        Assert.Equal("01/04/2025 03:30:05 PM", row("ARD_DATE"))
        Assert.Equal("31/03/2025 09:00:00 AM", row("IPD_DATE"))
        Assert.Equal("31/12/2027", row("ard_expdate"))
        Assert.Equal("01/04/2025", row("arD_NEFTDATE"))
        Assert.Equal("", row("ARC_CHEQDATE"))
        ' The NEFT amount was given as text with a thousands separator and two decimals, and reads
        ' back as the decimal 1000.
        Assert.Equal(1000D, row("arN_NEFT"))
        ' The machine comes back joined with its bank as B1,M1.
        Assert.Equal("B1,M1", row("SW_CODE"))
        Assert.Equal("0", row("arC_HOSBKCCODE"))
        Assert.Equal("0", row("BP_CODE"))
        Assert.Equal("Female", row("ptc_sex"))
        Assert.Equal("B1", _bll.GetSwipemachinesdefault("M1"))
    End Sub

    <Fact>
    Public Sub EditCancelAndRefundShapeTheHistory()
        Dim first As IPAdvanceDTO = Save(1000, "01/04/2025 10:00:00 AM")
        Dim second As IPAdvanceDTO = Save(500, "01/04/2025 11:00:00 AM")
        second.TotAdvAmount = 700
        second.CashAmount = 700
        ' Mode E edits the saved entry, here from 500 to 700.
        Assert.Equal("True", _bll.SaveAdvanceEntry(second, New ApplogDto With {.APC_ACTION = "M"}, "E"))
        Assert.Equal(700D, _bll.AdvanceDetails(second.SLNO).Rows(0)("ARN_AMOUNT"))
        ' Mode D cancels; a second cancel and an edit of the cancelled entry both give "False",
        ' and the row stays, marked C.
        Assert.Equal("True", _bll.SaveAdvanceEntry(New IPAdvanceDTO With {.SLNO = second.SLNO}, New ApplogDto(), "D"))
        Assert.Equal("False", _bll.SaveAdvanceEntry(New IPAdvanceDTO With {.SLNO = second.SLNO}, New ApplogDto(), "D"))
        Assert.Equal("False", _bll.SaveAdvanceEntry(second, New ApplogDto(), "E"))
        Assert.Equal("C", _bll.AdvanceDetails(second.SLNO).Rows(0)("ARC_CANCEL"))

        Sql("INSERT INTO ip_refund VALUES ('RF1', '1', '2025-04-02 09:00:00', '" & first.SLNO & "', 300)")
        Assert.Equal("300", _bll.CheckAdvanceRefund(first.SLNO))
        Assert.Equal("0", _bll.CheckAdvanceRefund(second.SLNO))
        Dim history As DataTable = _bll.GetAdvanceHistory("IP1")
        ' The cancelled second advance does not appear, leaving the first advance and then its
        ' refund.
        Assert.Equal({"Advance", "Refund"}, history.Rows.Cast(Of DataRow).Select(Function(r) r("ind").ToString()))
        ' The advance of 1000 less the refund of 300 gives 700.
        Assert.Equal(700D, CDec(history.Rows(0)("AdvAmnt")) - CDec(history.Rows(1)("AdvAmnt")))
        Assert.Equal("02/04/2025 09:00:00 AM", history.Rows(1)("ArdDate"))
    End Sub

    <Fact>
    Public Sub DischargeAndCashClosings()
        Dim dto As IPAdvanceDTO = Save(1000, "01/04/2025 10:00:00 AM")
        Sql("INSERT INTO cash_close (us_code, cn_code, ccd_date) VALUES ('U01', '1', '2025-04-01 18:00:00'), ('U02', '2', '2025-04-01 09:00:00'),
             ('U02', '2', '2025-04-02 08:00:00'), ('U01', '1', '2025-04-02 18:00:00')")
        ' The advance was saved by U01 on counter 1 at 10:00; of the four closes, counter 1 has
        ' two later than that and counter 2 one, matching the counts expected below.
        Assert.Equal("1", _bll.ChkcashclosedoneY("U01", dto.SLNO, #4/1/2025 10:00:00 AM#))
        Assert.Equal("0", _bll.ChkcashclosedoneY("U02", dto.SLNO, #4/1/2025 10:00:00 AM#))
        Assert.Equal("2", _bll.ChkcashclosedoneN("1", dto.SLNO))
        Assert.Equal("1", _bll.ChkcashclosedoneN("2", dto.SLNO))

        ' The number is trimmed and upper-cased, so " p1 " becomes P1.
        Assert.Equal("P1", New PatientBLL().PatientNumberConvert(" p1 "))
        Assert.Equal("IP1", _bll.findIpno("P1", "01"))
        Assert.Equal(#3/31/2025 9:00:00 AM#, _bll.GetPatientInfo("P1", "01").Rows(0)("IPD_DATE"))
        ' Y while the admission has no discharge; once dmc_slno and dmd_date are set it turns N,
        ' findIpno finds no open admission, and findValidPtno still finds the patient.
        Assert.Equal("Y", _bll.CheckDischargeStatus("IP1", "01"))
        Sql("UPDATE ip_admission SET dmc_slno = 'D1', dmd_date = '2025-04-03 12:00:00'")
        Assert.Equal("N", _bll.CheckDischargeStatus("IP1", "01"))
        Assert.Equal("", _bll.findIpno("P1", "01"))
        Assert.Equal("P1", _bll.findValidPtno("P1"))
    End Sub

    <Fact>
    Public Sub NewDatabaseHospitalSettings()
        ' A fresh database gives a financial year starting in month 4, a PAN limit of 200000, no
        ' card expiry check, two decimals and a minimum advance of 0.
        Assert.Equal(4, New OPAdvanceBLL().GetHON_FMONTH())
        Assert.Equal(200000D, _bll.GetPanLimit("01"))
        Assert.Equal("N", _bll.CheckCreditcardExpdt())
        Assert.Equal(2, New HospitalBLL().Retrieve(New Criteria())(0).HospitalDecimal)
        Assert.Equal(0D, CDec(_bll.GetAdvanceAmountLimit("IP1").Rows(0)("MinAmnt")))
    End Sub
End Class
