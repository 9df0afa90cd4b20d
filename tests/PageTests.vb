Imports Mono.Data.Sqlite

''' <summary>
''' The jobs of the advance entry screen, through the page as the web server runs it (host/test.sh
''' serves it with the schema plus tests/data.sql): one test a job, then the checks they rest on.
''' </summary>
Public Class PageTests
    Private Const Page As String = "/IP/IPAdvance.aspx"
    ''' <summary>
    ''' One day after the day the class is first used, in the page's dd/MM/yyyy form, for the dates
    ''' the page refuses when they are past.
    ''' </summary>
    Private Shared ReadOnly Tomorrow As String = Date.Today.AddDays(1).ToString("dd/MM/yyyy")

    ''' <summary>
    ''' Reads one value straight from the database the site serves, named by SITE_DB; NULL or no row
    ''' comes back as an empty string.
    ''' </summary>
    Private Shared Function Stored(ByVal sql As String) As String
        Using con As New SqliteConnection("Data Source=" & Environment.GetEnvironmentVariable("SITE_DB")), cmd As New SqliteCommand(sql, con)
            con.Open()
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>Opens the screen for patient P1 and saves it with these fields, as btSave's script does.</summary>
    Private Shared Function Save(ByVal ParamArray fields As String()) As String
        ' A new signed-in browser for each save, loaded first so the post carries the page's
        ' hidden fields.
        Dim b As New Browser()
        b.Get(Page)
        ' The patient and admission come first, so later pairs in fields override them.
        Return b.PostBack(Page, "btnadvsav", {"txtPatientID", "P1", "hdIpNo", "IP1"}.Concat(fields).ToArray())
    End Function

    <Fact>
    Public Sub OpensTheScreenAfterSignIn()
        Dim anonymous As New Browser(False)
        anonymous.Get(Page)
        ' Without sign-in the page redirects to the sign-in page, which Send does not follow, so
        ' the target stays in Location.
        Assert.Contains("Login.aspx?ReturnUrl=", anonymous.Location)
        Dim b As New Browser()
        b.Get(Page)
        ' The number shown is one more than the highest saved for counter 1, or 1 when there is
        ' none.
        Assert.Equal(Stored("SELECT IFNULL(MAX(ar_no), 0) + 1 FROM ip_advance WHERE cn_code = '1'"), b.Field("advno"))
        Assert.Matches("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d [AaPp][Mm]$", b.Field("advdate"))
        Dim yy As Integer = Date.Today.Year Mod 100
        ' The year runs from April: with yy = 25 it is 2526 from April on and 2425 before.
        Assert.Equal(If(Date.Today.Month >= 4, yy & (yy + 1), (yy - 1) & yy), b.Form("hdnFinYear"))
        Assert.Contains("<option value=""SBI"">State Bank</option>", b.Html)
        ' Swipe machine options carry the bank and the machine joined by a comma as their value.
        Assert.Contains("<option value=""SBI,SW1"">Front desk POS</option>", b.Html)
        Assert.Contains("<option value=""NEFT"">NEFT</option>", b.Html)
        Assert.Equal("200000", b.Form("hidPan"))
        Assert.DoesNotContain("id=""txtCurrency""", b.Html)
    End Sub

    <Fact>
    Public Sub GetPatientFillsAnAdmittedPatientAndTellsTheOthers()
        Dim b As New Browser()
        ' The number is sent with spaces around it and still finds the patient.
        Dim json As String = b.PageMethod(Page & "/GetPatient", "{""paramData"":{""ptno"":"" P1 "",""hocode"":""01""}}")
        ' These values come from tests/data.sql, not from the seed CoreTests uses.
        For Each part As String In {"""name"":""Asha Menon""", """gender"":""Female""", """age"":""42 Yrs,3 Months,10 Days""", """mobile"":""9847000001""",
                                    """RoomNo"":""204""", """BdcNo"":""B2""", """IpNo"":""IP1""", """AdmDate"":""01/04/2025 09:30:00 AM"""}
            Assert.Contains(part, json)
        Next
        ' A patient who exists but is not admitted gets isadmitted N; an unknown number gets ptno
        ' 0.
        Assert.Contains("""isadmitted"":""N""", b.PageMethod(Page & "/GetPatient", "{""paramData"":{""ptno"":""P2"",""hocode"":""01""}}"))
        Assert.Contains("""ptno"":""0""", b.PageMethod(Page & "/GetPatient", "{""paramData"":{""ptno"":""NOSUCH"",""hocode"":""01""}}"))
    End Sub

    <Fact>
    Public Sub OpensForAPatientChosenElsewhere()
        Dim b As New Browser()
        ' From BE the patient is filled in, its script runs and the search button is hidden; from
        ' the patient search the button stays.
        b.Get(Page & "?from=BE&ptno=P1")
        Assert.Equal("P1", b.Form("txtPatientID"))
        Assert.Contains("Patientinfo();", b.Html)
        Assert.DoesNotContain("id=""btnSearch""", b.Html)
        b.Get(Page & "?from=Patientsearch&ptno=P1")
        Assert.Equal("P1", b.Form("txtPatientID"))
        Assert.Contains("id=""btnSearch""", b.Html)
    End Sub

    <Fact>
    Public Sub SearchGoesToThePatientSearchWithTheHospital()
        Dim b As New Browser()
        b.Get(Page & "?CallFrom=PB")
        ' The search links carry the hospital code from sign-in, plus CallFrom when the page was
        ' opened with it.
        Assert.Contains("../IP/IPPatientSearch.aspx?from=advance&HoCode="" + '01'", b.Html)
        Assert.Contains("../IP/IPPatientSearch.aspx?from=advance&CallFrom=PB&HoCode="" + '01'", b.Html)
    End Sub

    <Fact>
    Public Sub SavesANewAdvance()
        Dim html As String = Save("txtCashAmt", "150.50", "txtDescription", "Saved by cash")
        ' This message has two spaces where the message after an edit has one, so each is matched
        ' exactly.
        Assert.Contains("Data saved successfully.  Do you want to print?", html)
        ' 150.50 reads back as 150.5 once SQLite turns the number into text; user U01 and counter
        ' 1 come from sign-in.
        Assert.Equal("150.5|150.5|P1|U01|1", Stored("SELECT arn_cash || '|' || arn_amount || '|' || pt_no || '|' || us_code || '|' || cn_code FROM ip_advance WHERE arc_description = 'Saved by cash'"))
        Save("txtCardAmt", "200.00", "txtCardNo", "4111", "Ddlswipemachine", "SBI,SW1", "DdlDepositBank", "0", "txtDescription", "Saved by card")
        ' The machine value SBI,SW1 is stored split: machine SW1 in sw_code, bank SBI in
        ' arc_hosbkccode.
        Assert.Equal("SW1|SBI|200", Stored("SELECT sw_code || '|' || arc_hosbkccode || '|' || arn_amount FROM ip_advance WHERE arc_description = 'Saved by card'"))
    End Sub

    <Fact>
    Public Sub SaveRefusesIncompletePayments()
        ' Each case is the warning, then the fields; most add one more field than the case before,
        ' so the page moves on to the next missing item.
        For Each c As String() In {
            New String() {"Please enter cheque number.", "txtChequeDDAmt", "100.00"},
            New String() {"Please enter cheque date.", "txtChequeDDAmt", "100.00", "txtInstrumentNo", "12"},
            New String() {"Cheque date cannot be less than current date", "txtChequeDDAmt", "100.00", "txtInstrumentNo", "12", "txtDateOnInstrument", "01/01/2020"},
            New String() {"Incorrect date format.", "txtChequeDDAmt", "100.00", "txtInstrumentNo", "12", "txtDateOnInstrument", "2030-01-01"},
            New String() {"Please select the Depositing Bank.", "txtChequeDDAmt", "100.00", "txtInstrumentNo", "12", "txtDateOnInstrument", Tomorrow},
            New String() {"Please enter card number.", "txtCardAmt", "100.00"},
            New String() {"Credit card expired", "txtCardAmt", "100.00", "txtCardNo", "4111", "txtCardExpDate", "01/01/2020"},
            New String() {"Please select the swiping machine.", "txtCardAmt", "100.00", "txtCardNo", "4111"},
            New String() {"Please enter Transfer Date.", "txtBanktnsfrAmnt", "100.00"},
            New String() {"Please enter Reference #.", "txtBanktnsfrAmnt", "100.00", "txtTransferDate", Tomorrow},
            New String() {"Please select the Bank Payment.", "txtBanktnsfrAmnt", "100.00", "txtTransferDate", Tomorrow, "txtReferenceNo", "UTR1"},
            New String() {"Please enter advance amount."},
            New String() {"Please enter description.", "txtCashAmt", "10.00", "txtDescription", " "}}
            ' Each case is posted from a fresh page, and the warning comes back as a call to the
            ' page's ShowError1 script.
            Assert.Contains("ShowError1('Warning','" & c(0) & "')", Save(c.Skip(1).ToArray()))
        Next
        ' None of the refused saves left a row carrying this description.
        Assert.Equal("0", Stored("SELECT COUNT(*) FROM ip_advance WHERE arc_description = 'Amount Received Towards Advance'"))
    End Sub

    <Fact>
    Public Sub OpensASavedAdvanceWithItsWarnings()
        Dim b As New Browser()
        ' T-CLS was cash-closed, so it opens in edit mode with a warning and without the save
        ' button.
        b.Get(Page & "?SlNo=T-CLS")
        Assert.Equal("903", b.Field("advno"))
        Assert.Equal("02/04/2025 10:00:00 AM", b.Field("advdate"))
        Assert.Equal("Asha Menon", b.Form("ptname"))
        Assert.Equal("100.00", b.Form("txtCashAmt"))
        Assert.Equal("Cash closed", b.Form("txtDescription"))
        Assert.Equal("E", b.Form("hdnedit"))
        Assert.Contains("Cash close done. Cannot edit", b.Html)
        Assert.DoesNotContain("id=""btSave""", b.Html)
        b.Get(Page & "?SlNo=T-CAN")
        Assert.Equal("Cancelled", b.Field("lblCancel"))
        b.Get(Page & "?SlNo=T-DIS")
        Assert.Contains("Patient already discharged. Cannot edit", b.Html)
    End Sub

    <Fact>
    Public Sub UpdatesAnAdvanceWithItsAuditRow()
        Dim b As New Browser()
        b.Get(Page & "?SlNo=T-EDT")
        ' The post starts from the loaded page's hidden fields, which keep it an edit of T-EDT
        ' rather than a new advance.
        Assert.Contains("Data saved successfully. Do you want to print?", b.PostBack(Page, "btnadvsav", "txtCashAmt", "250.00", "txtDescription", "Edited"))
        Assert.Equal("250|Edited", Stored("SELECT arn_amount || '|' || arc_description FROM ip_advance WHERE arc_slno = 'T-EDT'"))
        ' The log row keeps the payment before and after the edit, keyed by the advance number,
        ' 905.
        Assert.Equal("M|CASH 100.00|CASH 250.00|U01", Stored("SELECT apc_action || '|' || apc_before || '|' || apc_after || '|' || us_code FROM app_log WHERE apc_docno = '905'"))
    End Sub

    <Fact>
    Public Sub CancelsAnAdvanceWithItsReason()
        Dim b As New Browser()
        b.Get(Page & "?SlNo=T-DEL")
        ' The reason travels in hdnreason with the post of the hidden delete button.
        Assert.Contains("Data deleted successfully", b.PostBack(Page, "btHidDelete", "hdnreason", "Wrong patient"))
        Assert.Equal("C", Stored("SELECT arc_cancel FROM ip_advance WHERE arc_slno = 'T-DEL'"))
        Assert.Equal("Wrong patient", Stored("SELECT apc_reason FROM app_log WHERE apc_docno = '906'"))
    End Sub

    <Fact>
    Public Sub CancelIsRefusedWhereTheAdvanceCannotGo()
        For Each c As String() In {New String() {"T-DIS", "Patient already discharged .Cannot Delete"}, New String() {"T-CAN", "IP Advance already cancelled cannot Delete."},
                                   New String() {"T-CLS", "Cash close done.Cannot Delete"}, New String() {"T-REF", "Advance refunded.Cannot Delete"}}
            Dim b As New Browser()
            b.Get(Page & "?SlNo=" & c(0))
            Assert.Contains(c(1), b.PostBack(Page, "btHidDelete", "hdnreason", "Try"))
        Next
        ' Joining the four flags gives just C, the one T-CAN already had, so none of the refusals
        ' cancelled anything.
        Assert.Equal("C", Stored("SELECT group_concat(arc_cancel, '') FROM ip_advance WHERE arc_slno IN ('T-DIS', 'T-CAN', 'T-CLS', 'T-REF')"))
    End Sub

    <Fact>
    Public Sub ShowsTheAdmissionsAdvancesAndRefunds()
        Dim b As New Browser()
        b.Get(Page & "?SlNo=T-H2")
        ' An empty target with a button's name and caption posts as a click of that button.
        b.PostBack(Page, "", "btnShowHistory", "Show Advance/Refund Details")
        ' Only the part from the history block on is checked, so the same text elsewhere on the
        ' page does not count.
        Dim history As String = b.Html.Substring(b.Html.IndexOf("id=""DivAdvHistory"""))
        Assert.Matches("lblamt_0"">300.00<[\s\S]*lblamt_1"">200.00<[\s\S]*lblamt_2"">50.00<", history)
        ' Advances of 300 and 200 total 500; less the 50 refund the balance is 450.
        Assert.Matches("lblTotalAdvance"">500.00<[\s\S]*lblRefundAdvance"">50.00<[\s\S]*lblBalance"">450.00<", history)
        Assert.DoesNotContain("909", history)
    End Sub

    <Fact>
    Public Sub PrintGoesToTheReceiptOfTheAdvance()
        Dim b As New Browser()
        b.Get(Page & "?SlNo=T-EDT")
        b.PostBack(Page, "", "btnPrint", " Print [Alt+P] ")
        ' The receipt is reached by a redirect, which Send does not follow, so the test reads
        ' Location.
        Assert.Contains("IP/PrintAdvance.aspx?ReqType=IP_PrintBill&arslno=T-EDT", b.Location)
    End Sub

    <Fact>
    Public Sub AmountLimitFillsTheMinimumAndTheRight()
        Dim b As New Browser()
        b.Get(Page)
        ' The patient is posted with the limit button, and the answer fills two hidden fields.
        b.PostBack(Page, "BtnGetAmntLimit", "txtPatientID", "P1")
        Assert.Equal("500", b.Form("hdMinAmount"))
        Assert.Equal("Y", b.Form("hdAllowMinAdvance"))
    End Sub

    <Fact>
    Public Sub SwipeMachineGivesItsBank()
        ' The page method answers with the machine's bank as Bkc_Code.
        Assert.Contains("""Bkc_Code"":""SBI""", New Browser().PageMethod(Page & "/Getswipemachine", "{""paramData"":{""swcode"":""SW1""}}"))
    End Sub
End Class
