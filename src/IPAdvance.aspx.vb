Imports System.Web.Services
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class IP_IPAdvance
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Settings service used by LoadDetails to fill _HospSettingDto on every call, first load or
    ''' postback.
    ''' </summary>
    Dim _SettingsBLL As New SettingsBLL()
    Dim _HospSettingDto As New HospitalSettingsDto()
    Private _genFun As New GenFunction
    ''' <summary>
    ''' Runs a hospital lookup each time the page object is built, which is once per request, so
    ''' decimalCount holds the hospital's decimal places before any handler runs. LoadDetails and
    ''' btnShowHistory_Click read the same value again and overwrite it. Every FormatNumber call in
    ''' the page rounds amounts to this many places.
    ''' </summary>
    Dim decimalCount As Decimal = New HospitalBLL().Retrieve(New Criteria())(0).HospitalDecimal
    Dim _HospitalDto As New HospitalDto()

    ''' <summary>
    ''' Runs on every request. LoadDetails does the full first-time setup only when the page is not
    ''' a postback. The CallFrom check and the PAN limit run on postbacks too, because scripts
    ''' registered in an earlier response are not sent again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim bll As New IPAdmissionBLL
        Try
            If Not IsPostBack Then
                ' A "from" value of BE is copied to hidFrom so the client script can tell the
                ' entry came that way. LoadDetails handles the same value separately, by locking
                ' the patient field.
                If (Not IsNothing(Request("from"))) AndAlso Request("from") = "BE" Then
                    hidFrom.Value = "BE"
                End If
                ' The string from CheckCreditcardExpdt is stored in hdnExpdtflag. When the flag is
                ' "Y", btnadvsav_ServerClick demands a card expiry date and
                ' ApplyStyleForMandatoryEntries marks that field mandatory; "N" only enables it.
                hdnExpdtflag.Value = bll.CheckCreditcardExpdt().ToString()
                LoadDetails()
            End If
            ' CallFrom=PB marks the page as opened from elsewhere, so both close buttons are
            ' hidden. btnPrint_Click passes the same flag on to the print page.
            If (Not IsNothing(Request("CallFrom"))) AndAlso Request("CallFrom") = "PB" Then
                btnClose.Visible = False
                _genFun.RunScript(Me, "$('#DivRightCloseButton').hide();", True)
            End If

            ' hidPan is set only when the limit is positive, so a zero limit leaves whatever value
            ' is already there. ApplyStyleForMandatoryEntries treats an empty or zero hidPan as
            ' "no PAN requirement".
            Dim amt As Decimal = bll.GetPanLimit(Session("HoCode"))
            If amt > 0.0 Then
                hidPan.Value = amt
            End If

        Catch ex As Exception
            ' The exception is only logged, and the page still renders. DivAdvHistory is hidden
            ' below even when loading fails.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
        ' Runs after the Try block on every load. Load fires before the click handlers, so the
        ' history panel is visible only on the response where btnShowHistory_Click sets it back to
        ' True.
        DivAdvHistory.Visible = False
    End Sub

    ''' <summary>
    ''' Resets the form to "new advance" mode: hdnedit becomes "S", the financial year is refreshed
    ''' and the save button is disabled. Everything inside the IsPostBack block runs only on first
    ''' load. When the save handlers call this after a successful save, only the top part runs,
    ''' which is what switches the next save back to a new entry.
    ''' </summary>
    Public Sub LoadDetails()
        Dim bll As New IPAdmissionBLL
        _HospSettingDto = _SettingsBLL.GetHospitalSettings()
        Dim ipcounter As String
        Dim objGenFun As New GenFunction
        Dim HospDto As New HospitalDto()
        Dim HospBLL As New HospitalBLL()
        Dim criteria As New Criteria()

        hdnedit.Value = "S"
        HospDto = HospBLL.Retrieve(criteria)(0)
        ' Refreshes the field set by the initializer with the same first hospital row, so
        ' decimalCount is current before any amount is formatted on this request.
        decimalCount = HospDto.HospitalDecimal
        hdnFinYear.Value = GetFinYear()

        btnadvsav.Disabled = True
        ' ipcounter comes from Session("IpCounter"). A missing session value makes ipcounter
        ' Nothing, and the ToString call below then throws on first load.
        ipcounter = Session("IpCounter")
        hdIpCounter.Value = Session("IpCounter")

        If Not IsPostBack Then
            btnPrint.Visible = False
            BtDelete.Visible = False
            objGenFun.CheckSession()
            lblCancel.Visible = False

            ' The advance date is written in the "dd/MM/yyyy hh:mm:ss tt" pattern.
            ' btnadvsav_ServerClick and LoadAdvance parse advdate back with exactly this pattern,
            ' so changing it here breaks those parses.
            advdate.InnerText = CDate(bll.GetAdvDate()).ToString("dd/MM/yyyy hh:mm:ss tt")
            advno.InnerText = bll.GetAdvNo(ipcounter.ToString())

            Dim dtBank As New DataTable
            dtBank = bll.GetBank()
            DdlDepositBank.DataSource = dtBank
            DdlDepositBank.DataTextField = "BKC_DESC"
            DdlDepositBank.DataValueField = "BKC_CODE"
            DdlDepositBank.DataBind()
            ' Each dropdown gets a "0" placeholder at index 0. The validation in
            ' btnadvsav_ServerClick checks SelectedValue = "0" to detect "nothing chosen", and
            ' Clear resets all three lists to index 0.
            DdlDepositBank.Items.Insert(0, New System.Web.UI.WebControls.ListItem("---- Select ----", "0"))
            _genFun.RunScript(Me, "DisableTextBoxes();", True)

            Dim dt2 As New DataTable
            dt2 = bll.GetSwipemachines()
            Ddlswipemachine.DataSource = dt2
            Ddlswipemachine.DataTextField = "Swc_Desc"
            Ddlswipemachine.DataValueField = "Sw_Code"
            Ddlswipemachine.DataBind()
            Ddlswipemachine.Items.Insert(0, New System.Web.UI.WebControls.ListItem("---- Select ----", "0"))
            _genFun.RunScript(Me, "DisableTextBoxes();", True)

            Dim dt3 As New DataTable
            dt3 = bll.GetBankPaymentDetails()
            Ddlbankpayment.DataSource = dt3
            ' The bank payment list shows bpc_paytypes and posts bp_code. btnadvsav_ServerClick
            ' requires a choice here only when a bank transfer amount is entered.
            Ddlbankpayment.DataTextField = "bpc_paytypes"
            Ddlbankpayment.DataValueField = "bp_code"
            Ddlbankpayment.DataBind()
            Ddlbankpayment.Items.Insert(0, New System.Web.UI.WebControls.ListItem("---- Select ----", "0"))
            _genFun.RunScript(Me, "DisableTextBoxes();", True)

            Dim crConv As String = bll.GetCurrencyConversionDetails(Session("HoCode"))
            ' Only "Y" turns on the currency row and sets hidCurrency. SaveAdvanceEntry,
            ' UpdateAdvanceEntry and LoadAdvance send or read the currency code and exchange
            ' values only when hidCurrency is "Y".
            If crConv = "Y" Then
                hidCurrency.Value = "Y"
                trCurrency.Visible = True
            Else
                trCurrency.Visible = False
            End If

            Dim amt As Decimal = bll.GetPanLimit(Session("HoCode"))
            If amt > 0.0 Then
                hidPan.Value = amt
            End If

            ' An SlNo query value opens an existing advance. LoadAdvance fills the form and
            ' switches hdnedit to "E", so the next save becomes an update.
            If Not Request("SlNo") = "" Then
                LoadAdvance(Request("SlNo").ToString())
            End If

            ' Patient preloading happens only for "from" values of Patientsearch or BE, and only
            ' with a non-empty ptno. For example, from=BE&ptno=123 fills the box, locks it, hides
            ' the search, delete, print and cancel controls, and then calls the client-side
            ' Patientinfo().
            If (Request("from") = "Patientsearch" And Not Request("ptno") = "") Or _
                (Request("from") = "BE" And Not Request("ptno") = "") Then
                If (Request("from") = "BE" And Not Request("ptno") = "") Then
                    divimgSearch.Visible = False
                    btnSearch.Visible = False
                    BtDelete.Visible = False
                    btnPrint.Visible = False
                    txtPatientID.Enabled = False
                    btnCancel.Visible = False
                End If
                txtPatientID.Text = Request("ptno").Trim()
                _genFun.RunScript(Me, "$('#CallingPageDivSearch').hide(); $('#UpdatePanel1').show();", True)
                ' The patient number is passed through JavaScriptStringEncode before it is placed
                ' inside the quoted jQuery call. A quote in the query value then cannot end the
                ' script string.
                _genFun.RunScript(Me, "$('#txtPatientID').val('" & System.Web.HttpUtility.JavaScriptStringEncode(Request("ptno").Trim()) & "');", True)
                _genFun.RunScript(Me, "Patientinfo();", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Page method called from the client to load a patient. It reads the session through
    ''' HttpContext because a Shared method has no page instance. paramData must contain "ptno", and
    ''' "hocode" once the patient is valid and admitted, because the Dictionary indexer throws on a
    ''' missing key. Nothing here catches that.
    ''' </summary>
    <WebMethod()>
    Public Shared Function GetPatient(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim data = New Dictionary(Of String, String)()
        Dim bll As New OPAdvanceBLL()
        Dim iBll As New IPAdmissionBLL()
        Dim pBll As New PatientBLL()
        Dim ipno As String
        Dim dt As New DataTable
        Dim ptNo As String = ""
        Dim validptno As String = ""
        Dim _genFun As New GenFunction
        ' The entered number is normalised by PatientNumberConvert first, and all lookups below
        ' use the converted value. The "ptno" returned to the client is also the converted form.
        ptNo = pBll.PatientNumberConvert(paramData("ptno"))
        ipno = iBll.findIpno(ptNo, System.Web.HttpContext.Current.Session("HoCode"))
        validptno = iBll.findValidPtno(ptNo)
        ' The result has three shapes. An invalid patient, or an admitted patient with no info
        ' rows, gives only ptno = "0". A valid patient with no IP number gives only isadmitted =
        ' "N" and no ptno key at all. Otherwise every field is filled. The client must check for
        ' both markers.
        If Not validptno = "" Then
            If Not ipno = "" Then
                ' The IP number lookup uses the session's hospital code, while the info query uses
                ' the hocode sent by the client. Both are needed for a full result.
                dt = iBll.GetPatientInfo(ptNo, paramData("hocode"))
                If dt.Rows.Count > 0 Then
                    data.Add("ptno", ptNo.ToString())
                    If dt.Rows(0)("PtPhoto").ToString() = "" Then
                        data.Add("photo", "../img/nophoto.png")
                    Else
                        ' The photo URL joins the row's path column, a backslash "\PatientPhoto\"
                        ' segment and the file name. For example, path "X" and file "p.jpg" give
                        ' "X\PatientPhoto\p.jpg". An empty PtPhoto falls back to the placeholder
                        ' image.
                        data.Add("photo", dt.Rows(0)("path").ToString() & "\PatientPhoto\" & dt.Rows(0)("PtPhoto").ToString())
                    End If
                    data.Add("name", dt.Rows(0)("ptc_ptname").ToString())

                    Dim vsex As String = ""
                    ' The single-letter sex code maps to a display word. Any code other than M, F
                    ' or T, including an empty one, becomes "Other".
                    Select Case dt.Rows(0)("ptc_sex")
                        Case "M"
                            vsex = "Male"
                        Case "F"
                            vsex = "Female"
                        Case "T"
                            vsex = "Transgender"
                        Case "O"
                            vsex = "Other"
                        Case Else
                            vsex = "Other"
                    End Select
                    data.Add("gender", vsex)

                    ' Builds text such as "34 Yrs,2 Months,5 Days" from the three age columns.
                    ' LoadAdvance builds age.Value in the same format.
                    data.Add("age", dt.Rows(0)("ptn_yearage").ToString() & " Yrs," & _
                                    dt.Rows(0)("ptn_monthage").ToString() & " Months," & _
                                    dt.Rows(0)("ptn_dayage").ToString() & " Days")
                    data.Add("address", dt.Rows(0)("ptc_loadd1").ToString() & "," & Environment.NewLine & _
                                        dt.Rows(0)("ptc_loadd2").ToString())
                    data.Add("address2", dt.Rows(0)("PTC_LOADD3").ToString() & "," & Environment.NewLine & _
                                        dt.Rows(0)("PTC_LOADD4").ToString())
                    data.Add("mobile", dt.Rows(0)("ptc_mobile").ToString())
                    ' The advance date and number shown for a new entry are fetched at lookup
                    ' time. For the number, the session's IP counter is passed in.
                    data.Add("advdate", bll.GetAdvDate())
                    data.Add("advno", iBll.GetAdvNo(System.Web.HttpContext.Current.Session("IpCounter")))
                    data.Add("IpNo", ipno)
                    data.Add("Dmc_slNo", dt.Rows(0)("DMC_SLNO").ToString())
                    data.Add("BdcNo", dt.Rows(0)("BDC_NO").ToString())
                    data.Add("RoomNo", dt.Rows(0)("RMC_ALIAS").ToString())
                    ' The admission date goes out in the same "dd/MM/yyyy hh:mm:ss tt" pattern
                    ' used for advdate.
                    data.Add("AdmDate", _genFun.GetDateString((dt.Rows(0)("IPD_DATE")), "dd/MM/yyyy hh:mm:ss tt"))
                Else
                    data.Add("ptno", "0")
                End If
            Else
                data.Add("isadmitted", "N")
            End If
        Else
            data.Add("ptno", "0")
        End If
        Return data
    End Function

    ''' <summary>
    ''' Returns the form to an empty new entry after a save or delete. Amount boxes are set to
    ''' "0.00" rather than "", because every "has an amount" test on this page compares the text
    ''' with "0.00". hdnedit, hdIpNo, hdnarslno and txtDescription are not touched here.
    ''' </summary>
    Private Sub Clear()
        imgPhoto.ImageUrl = "../img/nophoto.png"
        ptname.Value = ""
        txtPatientID.Text = ""
        gender.Value = ""
        age.Value = ""
        address.Value = ""
        address2.Value = ""
        mobile.Value = ""
        lblBed.Value = ""
        lblRoom.Value = ""
        advtotal.InnerText = "0.00"
        txtCashAmt.Value = "0.00"
        txtChequeDDAmt.Value = "0.00"
        txtInstrumentNo.Text = ""
        txtDateOnInstrument.Text = ""
        txtBankName.Text = ""
        txtReference.Text = ""
        txtCardAmt.Value = "0.00"
        txtCardNo.Text = ""
        txtCreditCardName.Text = ""
        txtReceiptNo.Text = ""
        txtCardExpDate.Text = ""
        txtAuthCode.Text = ""
        txtTransferDate.Text = ""
        txtBanktnsfrAmnt.Text = "0.00"
        txtReferenceNo.Text = ""
        chkIncDisbill.Checked = False
        hidCrCode.Value = ""
        hidNotation.Value = ""
        hidExchAmt.Value = ""
        hidExchRate.Value = ""
        txtCurrency.Value = ""
        txtExchAmt.Value = ""
        ' Clearing hidPan drops the PAN threshold for the rest of this response. Page_Load sets it
        ' again on the next request when the limit is positive.
        hidPan.Value = ""
        hidDmcSlno.Value = ""
        txtPanCard.Text = ""

        ' Index 0 is the "0" placeholder inserted by LoadDetails, so each list is reset to
        ' "nothing chosen".
        DdlDepositBank.SelectedIndex = 0
        Ddlswipemachine.SelectedIndex = 0
        Ddlbankpayment.SelectedIndex = 0
        Dim _genFun As New GenFunction
        _genFun.RunScript(Me, "$('#chkIncDisbill').attr('disabled', true);", True)

    End Sub

    ''' <summary>
    ''' Makes the instrument, card, transfer, cash and currency inputs read-only, and disables the
    ''' swipe machine list, on the client. LoadAdvance calls it when the loaded advance belongs to a
    ''' discharged patient.
    ''' </summary>
    Private Sub DisableControls()
        Dim objGenFun As New GenFunction
        objGenFun.RunScript(Me, "$('#txtInstrumentNo').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtDateOnInstrument').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtBankName').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtReference').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtCardAmt').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtCardNo').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtCreditCardName').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtReceiptNo').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtCardExpDate').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtCashAmt').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtBanktnsfrAmnt').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtTransferDate').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtReferenceNo').attr('readonly', true);", True)
        objGenFun.RunScript(Me, "$('#txtCurrency').attr('readonly', true);", True)
        _genFun.RunScript(Me, "$('#Ddlswipemachine').attr('disabled', 'disabled');", True)
    End Sub

    ''' <summary>
    ''' Builds an IPAdvanceDTO from the form and sends it to IPAdmissionBLL.SaveAdvanceEntry in mode
    ''' "S". It returns that call's string as it is: "True", "False" or a message that
    ''' btnadvsav_ServerClick shows to the user. Any exception is logged and turned into "False".
    ''' </summary>
    Private Function SaveAdvanceEntry() As String
        Try
            Dim dtoApplog As New ApplogDto()
            RunScript("PreventText();dateload();")

            Dim dto As New IPAdvanceDTO()
            Dim bll As New IPAdmissionBLL()
            Dim vdate As DateTime
            Dim advCheqDate As String
            Dim vTdate As DateTime
            Dim advARD_NEFTDATE As String
            Dim vExpDate As DateTime
            Dim advCardExpDate As String

            dto.PT_NO = txtPatientID.Text.Trim()
            ' An empty box counts as 0. The amount is then rounded to decimalCount places by
            ' FormatNumber, so with decimalCount 2, "100.456" becomes "100.46".
            dto.CashAmount = FormatNumber(Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)), decimalCount)
            dto.CheqAmount = FormatNumber(Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)), decimalCount)
            dto.CheqNo = txtInstrumentNo.Text

            ' The bank transaction type is "D" when a cheque amount is present, otherwise "B" when
            ' a transfer amount is present, otherwise it is left unset. Presence means the text is
            ' not exactly "0.00".
            If Not txtChequeDDAmt.Value = "0.00" Then
                dto.Ipc_Banktranstype = "D"
            ElseIf Not txtBanktnsfrAmnt.Text = "0.00" Then
                dto.Ipc_Banktranstype = "B"
            End If

            ' An empty cheque date is sent as Date.MinValue. Otherwise the text is parsed as
            ' dd/MM/yyyy into vdate by ConvertToDate.
            If Not txtDateOnInstrument.Text = "" Then
                advCheqDate = txtDateOnInstrument.Text
                _genFun.ConvertToDate(advCheqDate, vdate, "dd/MM/yyyy")
            Else
                vdate = Date.MinValue
            End If
            dto.CheqDate = vdate
            _genFun.AddToLogFile("Instrument Date: " & vdate, Nothing, "", "")

            dto.Bank = txtBankName.Text
            dto.Chqref = txtReference.Text

            dto.CardAmount = FormatNumber(Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)), decimalCount)
            dto.CardNo = txtCardNo.Text
            ' For card payments, the swipe machine value carries two codes separated by a comma.
            ' The first part becomes the depositing bank code and the second the swipe machine
            ' code; for example "B1,S2" gives bank B1 and machine S2. Without a card amount, the
            ' depositing bank dropdown supplies the bank code when something is chosen.
            If Not txtCardAmt.Value = "0.00" Then
                dto.sw_code = Ddlswipemachine.SelectedValue
                Dim str As String = Ddlswipemachine.SelectedValue.ToString()
                Dim words As String() = str.Split(New Char() {","c})
                If words.Length > 0 Then
                    dto.ARC_HOSBKCCODE = words(0) 'Depositing Bank code
                    dto.sw_code = words(1)
                Else
                    dto.ARC_HOSBKCCODE = Nothing 'Depositing Bank code
                    dto.sw_code = Nothing
                End If
            ElseIf Not DdlDepositBank.SelectedValue = "0" Then
                dto.ARC_HOSBKCCODE = DdlDepositBank.SelectedValue 'Depositing Bank code
            End If
            dto.bp_code = Ddlbankpayment.SelectedValue
            ' Fills the bank code from the depositing bank list whenever nothing set it above.
            ' With no selection, that value is the "0" placeholder.
            If dto.ARC_HOSBKCCODE Is Nothing Then dto.ARC_HOSBKCCODE = DdlDepositBank.SelectedValue
            dto.CardName = txtCreditCardName.Text
            dto.AdvReciept = txtReceiptNo.Text

            If Not txtCardExpDate.Text = "" Then
                advCardExpDate = txtCardExpDate.Text
                _genFun.ConvertToDate(advCardExpDate, vExpDate, "dd/MM/yyyy")
            Else
                vExpDate = Date.MinValue
            End If
            dto.CardExpDate = vExpDate
            _genFun.AddToLogFile("Expiry Date: " & vExpDate, Nothing, "", "")

            dto.AdvDescription = txtDescription.InnerText.Trim()

            Dim totamt As Decimal
            ' Sums cash, cheque, card and bank transfer, treating empty text as 0, then rounds to
            ' decimalCount places. For example, 1000 + 0 + 500.5 + 0 with decimalCount 2 gives
            ' 1500.50.
            totamt = FormatNumber(Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)) +
                                 Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)) +
                                 Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)) +
                                 Convert.ToDouble(IIf(Not txtBanktnsfrAmnt.Text = "", txtBanktnsfrAmnt.Text, 0)), decimalCount)


            dto.TotAdvAmount = FormatNumber(totamt, decimalCount)
            dto.AdvType = "C"

            ' The advance number shown on screen is used as it is and copied to hdnadvno.
            dto.AdvNO = advno.InnerText
            hdnadvno.Value = advno.InnerText
            dto.CCAuthCode = txtAuthCode.Text
            dto.ARC_CARDAPPCODE = txtReceiptNo.Text
            dto.FinYear = hdnFinYear.Value
            ' The transfer amount is passed as the raw text of the box, not rounded like the other
            ' amounts. UpdateAdvanceEntry rounds it.
            dto.ARN_NEFT = txtBanktnsfrAmnt.Text
            dto.ARC_NEFTREFNO = txtReferenceNo.Text
            If Not txtTransferDate.Text = "" Then
                advARD_NEFTDATE = txtTransferDate.Text
                _genFun.ConvertToDate(advARD_NEFTDATE, vTdate, "dd/MM/yyyy")
            Else
                vTdate = Date.MinValue
            End If
            _genFun.AddToLogFile("Transfer Date: " & vTdate, Nothing, "", "")
            dto.ARD_NEFTDATE = vTdate

            dto.IPNO = hdIpNo.Value
            dto.AdvDate = advdate.InnerText
            dto.AdvRefund = FormatNumber(0, decimalCount)

            Dim strAdvSlNo As String

            strAdvSlNo = bll.GetAdvSlNo(Date.Now.Year, Session("HoCode").ToString())
            ' The serial number returned by GetAdvSlNo loses its first two characters and gets the
            ' session hospital code in front. For example, "AB00012" with hospital code "H9"
            ' becomes "H900012". hdnarslno keeps the same value for printing.
            strAdvSlNo = bll.GetAdvSlNo(Date.Now.Year, Session("HoCode").ToString()).Remove(0, 2)
            strAdvSlNo = strAdvSlNo.Insert(0, Session("HoCode").ToString())
            dto.SLNO = strAdvSlNo
            hdnarslno.Value = strAdvSlNo

            dto.US_CODE = Session("UserCode").ToString()
            dto.ARD_SETTLED = FormatNumber(0, decimalCount)
            dto.CN_CODE = Session("IpCounter").ToString()
            dto.MH_CODE = Session("HoCode").ToString()
            ' The currency code and exchange amount are sent only when currency conversion is on
            ' for this hospital. That state was set by LoadDetails on first load.
            If hidCurrency.Value = "Y" Then
                dto.ARC_CRCODE = hidCrCode.Value
                dto.ARN_EXRATE = hidExchAmt.Value
            End If
            dto.ARC_DISBILLONLY = IIf(chkIncDisbill.Checked, "Y", "N")
            dto.Arc_Pan = txtPanCard.Text
            ' The mode is set to "S" right before the call, so the BLL always treats this as a new
            ' advance.
            hdnedit.Value = "S"
            Dim Setvalue As String = bll.SaveAdvanceEntry(dto, dtoApplog, hdnedit.Value)
            Return Setvalue
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "False"
        End Try
    End Function

    ''' <summary>
    ''' ScriptManager ignores a second script registered with the same type and key. The key is
    ''' therefore the current second plus a Rnd value, which lets several RunScript calls in one
    ''' request, even within the same second, all reach the client.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String)
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), (Date.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500))), Script, True)
    End Sub

    ''' <summary>
    ''' Validates the payment details in a fixed order and stops at the first problem. Each stop
    ''' shows a warning, focuses the field and calls ApplyStyleForMandatoryEntries to restore the
    ''' client enable state lost on postback. It then saves (hdnedit "S") or updates (hdnedit "E")
    ''' and resets the form on success.
    ''' </summary>
    Protected Sub btnadvsav_ServerClick(sender As Object, e As EventArgs) Handles btnadvsav.ServerClick
        Dim ipBll As New IPAdmissionBLL()
        Dim advDate As DateTime
        Dim DateString As String
        Dim advCheqDate As DateTime
        Dim advCheqDateString As String
        Dim advCardExpDate As DateTime
        Dim advCardExpDateString As String

        RunScript("PreventText();dateload();")

        Try
            ' The advance date is parsed with its full time and then rewritten as "dd/MM/yyyy" and
            ' parsed again. This drops the time, so edit-mode checks compare calendar days with
            ' the advance date.
            _genFun.ConvertToDate(Me.advdate.InnerText.Trim(), advDate, "dd/MM/yyyy hh:mm:ss tt")
            DateString = _genFun.GetDateString(advDate, "dd/MM/yyyy")
            _genFun.ConvertToDate(DateString, advDate, "dd/MM/yyyy")

            ' A cheque amount is present whenever the text is not exactly "0.00". A number and a
            ' date are then required, and the date must parse as dd/MM/yyyy.
            If Not txtChequeDDAmt.Value = "0.00" Then
                If txtInstrumentNo.Text = "" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please enter cheque number.');", False)
                    _genFun.RunScript(Me, "$('#txtInstrumentNo').focus();", False)
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                If txtDateOnInstrument.Text = "" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please enter cheque date.');", False)
                    _genFun.RunScript(Me, "$('#txtDateOnInstrument').focus();", False)
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                advCheqDateString = txtDateOnInstrument.Text
                If _genFun.ConvertToDate(advCheqDateString, advCheqDate, "dd/MM/yyyy") = False Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Incorrect date format.');", False)
                    _genFun.RunScript(Me, "$('#txtDateOnInstrument').focus();", False)
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                ' The lower limit for the cheque date depends on the mode. A new advance ("S")
                ' cannot use a date before today, while an edit ("E") only needs a date on or
                ' after the advance's own date, so older advances stay editable.
                If hdnedit.Value = "S" Then
                    If advCheqDate < Date.Today Then
                        _genFun.RunScript(Me, "ShowError1('Warning','Cheque date cannot be less than current date');", False)
                        _genFun.RunScript(Me, "$('#txtDateOnInstrument').focus();", False)
                        ApplyStyleForMandatoryEntries()
                        Exit Sub
                    End If
                ElseIf hdnedit.Value = "E" Then
                    If advCheqDate < advDate Then
                        _genFun.RunScript(Me, "ShowError1('Warning','Cheque date cannot be less than advance date');", False)
                        _genFun.RunScript(Me, "$('#txtDateOnInstrument').focus();", False)
                        ApplyStyleForMandatoryEntries()
                        Exit Sub
                    End If
                End If
            End If

            ' Card validation. The card number is required. An expiry date, when given, must parse
            ' and must not be before today for a new advance, or before the advance date when
            ' editing. Without an expiry date, the entry is rejected only when hdnExpdtflag is
            ' "Y". A swipe machine must be chosen.
            If Not txtCardAmt.Value = "0.00" Then
                If txtCardNo.Text = "" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please enter card number.');", False)
                    _genFun.RunScript(Me, "$('#txtCardNo').focus();", False)
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                If Not txtCardExpDate.Text = "" Then
                    advCardExpDateString = txtCardExpDate.Text.Trim()
                    If _genFun.ConvertToDate(advCardExpDateString, advCardExpDate, "dd/MM/yyyy") = False Then
                        _genFun.RunScript(Me, "ShowError1('Warning','Incorrect date format.');", False)
                        _genFun.RunScript(Me, "$('#txtCardExpDate').focus();", False)
                        ApplyStyleForMandatoryEntries()
                        Exit Sub
                    End If
                    If hdnedit.Value = "S" Then
                        If advCardExpDate < Date.Today Then
                            _genFun.RunScript(Me, "ShowError1('Warning','Credit card expired');", False)
                            _genFun.RunScript(Me, "$('#txtCardExpDate').focus();", False)
                            ApplyStyleForMandatoryEntries()
                            Exit Sub
                        End If
                    ElseIf hdnedit.Value = "E" Then
                        If advCardExpDate < advDate Then
                            _genFun.RunScript(Me, "ShowError1('Warning','Expiry date cannot be less than advance date');", False)
                            _genFun.RunScript(Me, "$('#txtCardExpDate').focus();", False)
                            ApplyStyleForMandatoryEntries()
                            Exit Sub
                        End If
                    End If
                Else
                    If hdnExpdtflag.Value = "Y" AndAlso txtCardExpDate.Text = "" Then
                        _genFun.RunScript(Me, "ShowError1('Warning','Please enter card expiry date.');", False)
                        _genFun.RunScript(Me, "$('#txtCardExpDate').focus();", False)
                        ApplyStyleForMandatoryEntries()
                        Exit Sub
                    End If
                End If
                If Ddlswipemachine.SelectedValue = "0" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please select the swiping machine.');", False)
                    Ddlswipemachine.Focus()
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
            End If

            ' These catch an instrument or card number entered while its amount box is completely
            ' empty. A box holding "0.00" is not empty and passes this check.
            If Not txtInstrumentNo.Text = "" AndAlso txtChequeDDAmt.Value = "" Then
                _genFun.RunScript(Me, "ShowError1('Warning','Please enter cheque amount.');", False)
                txtChequeDDAmt.Focus()
                ApplyStyleForMandatoryEntries()
                Exit Sub
            ElseIf Not txtCardNo.Text = "" AndAlso txtCardAmt.Value = "" Then
                _genFun.RunScript(Me, "ShowError1('Warning','Please enter transfer amount.');", False)
                txtCardAmt.Focus()
                ApplyStyleForMandatoryEntries()
                Exit Sub
            End If
            ' Bank transfer validation, in this order: a transfer date is required and must parse
            ' as dd/MM/yyyy, then it must pass the same today/advance-date limit as cheques, then
            ' a reference number and a bank payment type are required.
            If Not txtBanktnsfrAmnt.Text = "0.00" Then
                If txtTransferDate.Text = "" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please enter Transfer Date.');", False)
                    _genFun.RunScript(Me, "$('#txtTransferDate').focus();", False)
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                Dim advBankTrnsfrDtString = txtTransferDate.Text.Trim()
                Dim advBankTrnsfrDt As DateTime
                If _genFun.ConvertToDate(advBankTrnsfrDtString, advBankTrnsfrDt, "dd/MM/yyyy") = False Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Incorrect date format.');", False)
                    _genFun.RunScript(Me, "$('#txtTransferDate').focus();", False)
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                If hdnedit.Value = "S" Then
                    If advBankTrnsfrDt < Date.Today Then
                        _genFun.RunScript(Me, "ShowError1('Warning','Transfer date cannot be less than current date');", False)
                        _genFun.RunScript(Me, "$('#txtTransferDate').focus();", False)
                        ApplyStyleForMandatoryEntries()
                        Exit Sub
                    End If
                ElseIf hdnedit.Value = "E" Then
                    If advBankTrnsfrDt < advDate Then
                        _genFun.RunScript(Me, "ShowError1('Warning','Transfer date cannot be less than advance date');", False)
                        _genFun.RunScript(Me, "$('#txtTransferDate').focus();", False)
                        ApplyStyleForMandatoryEntries()
                        Exit Sub
                    End If
                End If
                If txtReferenceNo.Text = "" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please enter Reference #.');", False)
                    txtReferenceNo.Focus()
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
                If Ddlbankpayment.SelectedValue = "0" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please select the Bank Payment.');", False)
                    Ddlbankpayment.Focus()
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
            End If

            Dim totAmt As Decimal
            ' The same four-part sum SaveAdvanceEntry stores. If every box is empty or zero, the
            ' total is 0 and the save stops here.
            totAmt = FormatNumber(Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)) +
                                  Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)) +
                                  Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)) +
                                  Convert.ToDouble(IIf(Not txtBanktnsfrAmnt.Text = "", txtBanktnsfrAmnt.Text, 0)), decimalCount)
            If totAmt = 0 Then
                _genFun.RunScript(Me, "ShowError1('Warning','Please enter advance amount.');", False)
                txtCashAmt.Focus()
                ApplyStyleForMandatoryEntries()
                Exit Sub
            End If
            If txtDescription.InnerText.Trim() = "" Then
                _genFun.RunScript(Me, "ShowError1('Warning','Please enter description.');", False)
                txtDescription.Focus()
                ApplyStyleForMandatoryEntries()
                Exit Sub
            End If
            ' Cheque and transfer amounts need a depositing bank. Card amounts take their bank
            ' from the swipe machine value instead, inside the save and update methods.
            If txtChequeDDAmt.Value <> "0.00" Or txtBanktnsfrAmnt.Text <> "0.00" Then
                If DdlDepositBank.SelectedValue = "0" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Please select the Depositing Bank.');", False)
                    DdlDepositBank.Focus()
                    ApplyStyleForMandatoryEntries()
                    Exit Sub
                End If
            End If
            ' On success the form is reset by LoadDetails, which sets hdnedit back to "S", and
            ' then by Clear. A fresh advance date and number are fetched before the print prompt
            ' is shown. A BLL message other than "True" or "False" is JavaScript-encoded and shown
            ' as a warning.
            If hdnedit.Value = "S" Then
                Dim Setvalue As String = SaveAdvanceEntry()
                If Setvalue = "True" Then
                    RunScript("PreventText();dateload();")
                    LoadDetails()
                    Clear()

                    Me.advdate.InnerText = ipBll.GetAdvDate()
                    advno.InnerText = ipBll.GetAdvNo(Session("IpCounter"))
                    _genFun.RunScript(Me, " $('#divconfirmation1').text('Data saved successfully.  Do you want to print?'); ShowPrintDialog();", False)
                ElseIf Setvalue = "False" Then
                    RunScript("ShowError1('Info','Data cannot be saved.')")
                    ApplyStyleForMandatoryEntries()
                    RunScript("$('#txtPatientID').focus();")
                Else
                    _genFun.RunScript(Me, "ShowError1('Warning','" & System.Web.HttpUtility.JavaScriptStringEncode(Setvalue) & "');", False)
                End If

            ElseIf hdnedit.Value = "E" Then
                ' An advance flagged "C" by LoadAdvance is never sent for update. Only the
                ' informational message is shown.
                If hdnarcancel.Value = "C" Then
                    RunScript("ShowError1('Info','Advance already cancelled cannot edit. ')")
                Else
                    Dim upResult As String = UpdateAdvanceEntry()
                    If upResult = "True" Then
                        RunScript("PreventText();dateload();")
                        LoadDetails()
                        Clear()
                        Me.advdate.InnerText = ipBll.GetAdvDate()
                        advno.InnerText = ipBll.GetAdvNo(Session("IpCounter"))
                        _genFun.RunScript(Me, " $('#divconfirmation1').text('Data saved successfully. Do you want to print?'); ShowPrintDialog();", False)
                    ElseIf upResult = "False" Then
                        RunScript("ShowError1('Info','Data cannot be updated. ')")
                    Else
                        _genFun.RunScript(Me, "ShowError1('Warning','" & System.Web.HttpUtility.JavaScriptStringEncode(upResult) & "');", False)
                    End If
                End If

            ElseIf hdnedit.Value = "D" Then
            End If

            RunScript("e.preventDefault();")
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the edited advance from the form and sends it with an audit-log DTO to the same BLL
    ''' SaveAdvanceEntry in mode "E". The row is identified by hdnarslno from LoadAdvance. Its
    ''' result string is returned unchanged, and nothing here catches exceptions, so they reach the
    ''' outer Try in btnadvsav_ServerClick.
    ''' </summary>
    Private Function UpdateAdvanceEntry() As String
        RunScript("PreventText();dateload();")
        Dim dto As New IPAdvanceDTO
        Dim dtoApplog As New ApplogDto

        Dim bll As New IPAdmissionBLL
        dto.PT_NO = txtPatientID.Text.Trim()
        dto.CashAmount = FormatNumber(Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)), decimalCount)
        dto.CheqAmount = FormatNumber(Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)), decimalCount)
        dto.CheqNo = txtInstrumentNo.Text
        ' Unlike SaveAdvanceEntry, the cheque date and card expiry text go into the DTO as they
        ' are, or as Date.MinValue when empty, without ConvertToDate.
        dto.CheqDate = IIf(Not txtDateOnInstrument.Text = "", txtDateOnInstrument.Text, Date.MinValue)
        dto.Bank = txtBankName.Text
        dto.Chqref = txtReference.Text
        dto.CardAmount = FormatNumber(Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)), decimalCount)

        dto.CardNo = txtCardNo.Text
        dto.CardName = txtCreditCardName.Text
        dto.AdvReciept = txtReceiptNo.Text
        dto.CardExpDate = IIf(Not txtCardExpDate.Text = "", txtCardExpDate.Text, Date.MinValue)
        dto.AdvDescription = txtDescription.InnerText.Trim()


        dto.IPNO = hdIpNo.Value
        dto.MH_CODE = Session("HoCode").ToString()

        Dim totamt As Decimal
        totamt = FormatNumber(Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)) +
                              Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)) +
                              Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)) +
                              Convert.ToDouble(IIf(Not txtBanktnsfrAmnt.Text = "", txtBanktnsfrAmnt.Text, 0)), decimalCount)


        dto.TotAdvAmount = FormatNumber(totamt, decimalCount)

        dto.AdvNO = advno.InnerText
        dto.CN_CODE = Session("IpCounter").ToString()
        dto.SLNO = hdnarslno.Value
        dto.CCAuthCode = txtAuthCode.Text
        dto.US_CODE = Session("UserCode").ToString()
        Dim dt As DateTime
        Dim dt1 As DateTime
        dt = DateTime.Now
        ' The stored advance date becomes the current time, written with the installed UI culture
        ' and read back with the invariant culture using the same pattern. If TryParseExact fails,
        ' dt1 is left at DateTime.MinValue and that value is what gets formatted.
        DateTime.TryParseExact(dt.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InstalledUICulture), "dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal, dt1)
        dto.AdvDate = dt1.ToString("dd/MM/yyyy hh:mm:ss tt")

        dto.FinYear = hdnFinYear.Value
        ' Here the transfer amount is rounded to decimalCount places, with empty text counting as
        ' 0.
        dto.ARN_NEFT = FormatNumber(Convert.ToDouble(IIf(Not txtBanktnsfrAmnt.Text = "", txtBanktnsfrAmnt.Text, 0)), decimalCount)
        dto.ARC_NEFTREFNO = txtReferenceNo.Text

        DateTime.TryParseExact(CDate(advdate.InnerText).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InstalledUICulture), "dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal, dt1)
        dtoApplog.APD_DOCDATE = CDate(dt1.ToString("dd/MM/yyyy hh:mm:ss tt"))

        Dim vTdate As DateTime
        Dim advARD_NEFTDATE As String

        If txtTransferDate.Text = "" Then
            dto.ARD_NEFTDATE = Date.MinValue
        Else

            advARD_NEFTDATE = txtTransferDate.Text
            _genFun.ConvertToDate(advARD_NEFTDATE, vTdate, "dd/MM/yyyy")
            _genFun.AddToLogFile("Transfer Date: " & vTdate, Nothing, "", "")
            dto.ARD_NEFTDATE = vTdate
        End If

        ' Same card and deposit-bank split as in SaveAdvanceEntry. Here there is no fallback when
        ' neither applies, so ARC_HOSBKCCODE can stay unset.
        If Not txtCardAmt.Value = "0.00" Then
            dto.sw_code = Ddlswipemachine.SelectedValue
            Dim str As String = Ddlswipemachine.SelectedValue.ToString()
            Dim words As String() = str.Split(New Char() {","c})
            If words.Length > 0 Then
                dto.ARC_HOSBKCCODE = words(0) 'Depositing Bank code
                dto.sw_code = words(1)
            Else
                dto.ARC_HOSBKCCODE = Nothing 'Depositing Bank code
                dto.sw_code = Nothing
            End If
        ElseIf Not DdlDepositBank.SelectedValue = "0" Then
            dto.ARC_HOSBKCCODE = DdlDepositBank.SelectedValue 'Depositing Bank code
        End If
        dto.bp_code = Ddlbankpayment.SelectedValue

        dtoApplog.APC_MODULE = "IP"
        dtoApplog.APC_DOCNO = advno.InnerText
        ' The audit log records the advance's original date, parsed from advdate. This replaces
        ' the value assigned to APD_DOCDATE earlier in this method.
        dtoApplog.APD_DOCDATE = CDate(CDate(advdate.InnerText).ToString("dd/MM/yyyy hh:mm:ss tt"))
        dtoApplog.APC_TYPE = "ADVANCE"
        ' The before and after text pair the amount loaded by LoadAdvance with the new total. For
        ' example, "CASH 1,000.00" and then "CASH 1500.50". The reason comes from hdnreason,
        ' filled on the client.
        dtoApplog.APC_BEFORE = "CASH " & hdnapcbefore.Value
        dtoApplog.APC_ACTION = "M"
        dtoApplog.APC_AFTER = "CASH " & totamt
        dtoApplog.PT_NO = txtPatientID.Text.Trim()
        dtoApplog.US_CODE = Session("UserCode").ToString()
        dtoApplog.APC_REASON = hdnreason.Value
        dtoApplog.CREATED_US_CODE = Session("UserCode").ToString()
        dtoApplog.apc_mhcode = Session("HoCode").ToString()
        ' The machine is the client IP from GenFunction. The OS user comes from
        ' Environment.UserName, which is the account of the server process, not the browser user.
        dtoApplog.APC_MACHINE = _genFun.GetClientIPAddress()
        dtoApplog.APC_OSUSER = Environment.UserName
        dtoApplog.APC_MODULEFROM = "WEBMODULE"

        If hidCurrency.Value = "Y" Then
            dto.ARC_CRCODE = hidCrCode.Value
            dto.ARN_EXRATE = hidExchAmt.Value
        End If
        dto.ARC_DISBILLONLY = IIf(chkIncDisbill.Checked, "Y", "N")
        dto.Arc_Pan = txtPanCard.Text

        hdnedit.Value = "E"
        Dim Setvalue As String = bll.SaveAdvanceEntry(dto, dtoApplog, hdnedit.Value)
        Return Setvalue
    End Function

    ''' <summary>
    ''' Cancels the loaded advance. The DTO carries only the cancel flag "C", the serial number and
    ''' the auth code, and the BLL's SaveAdvanceEntry is called in mode "D". The logged "after"
    ''' amount adds cash, cheque and card only; the transfer amount is not included.
    ''' </summary>
    Private Function DeleteAdvanceEntry() As String
        RunScript("PreventText();dateload();")
        Dim dto As New IPAdvanceDTO
        Dim dtoApplog As New ApplogDto

        Dim bll As New IPAdmissionBLL

        Dim totamt As Decimal
        totamt = FormatNumber(Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)) +
                  Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)) +
                  Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)), decimalCount)

        dto.Cancel = "C"
        dto.SLNO = hdnarslno.Value
        dto.CCAuthCode = hdnauthcode.Value

        dtoApplog.APC_MODULE = "IP"
        dtoApplog.APC_DOCNO = advno.InnerText
        dtoApplog.APD_DOCDATE = CDate(advdate.InnerText)
        dtoApplog.APC_TYPE = "ADVANCE"
        dtoApplog.APC_BEFORE = "CASH " & hdnapcbefore.Value
        dtoApplog.APC_ACTION = "M"
        dtoApplog.APC_AFTER = "CASH " & totamt
        dtoApplog.PT_NO = txtPatientID.Text.Trim()
        dtoApplog.US_CODE = Session("UserCode").ToString()
        dtoApplog.APC_REASON = hdnreason.Value
        dtoApplog.CREATED_US_CODE = Session("UserCode").ToString()
        dtoApplog.apc_mhcode = Session("HoCode").ToString()
        dtoApplog.APC_MACHINE = _genFun.GetClientIPAddress()
        dtoApplog.APC_OSUSER = Environment.UserName
        dtoApplog.APC_MODULEFROM = "WEBMODULE"

        hdnedit.Value = "D"
        Dim Setvalue As String = bll.SaveAdvanceEntry(dto, dtoApplog, hdnedit.Value)
        Return Setvalue
    End Function

    ''' <summary>
    ''' Builds the financial-year text from the advance date and the starting month returned by
    ''' GetHON_FMONTH. With start month 1 it is the four-digit year. Otherwise it is two-digit years
    ''' joined together. For example, with start month 4 and year yy = 24, month 5 gives "2425" and
    ''' month 2 gives "2324". LoadDetails stores it in hdnFinYear for the save and update methods.
    ''' </summary>
    Private Function GetFinYear() As String
        Dim year As String
        Dim opAdvbll As New OPAdvanceBLL
        Dim currDate As Date
        year = ""
        currDate = CDate(opAdvbll.GetAdvDate)
        Dim startmonth As Integer

        startmonth = opAdvbll.GetHON_FMONTH()

        If startmonth = 1 Then
            year = currDate.Year
        Else
            If Convert.ToInt32(currDate.Month) >= startmonth Then
                year = currDate.ToString("yy") & (Convert.ToInt64(currDate.ToString("yy")) + 1).ToString()
            Else
                year = (Convert.ToInt64(currDate.ToString("yy")) - 1).ToString() + currDate.ToString("yy")
            End If
        End If
        GetFinYear = year
    End Function

    ''' <summary>
    ''' Fills the form from one saved advance and sets hdnedit to "E", so the next save runs
    ''' UpdateAdvanceEntry. It then applies the locks in this order: cancelled, discharged, cash
    ''' closed. Each lock hides or disables controls. An empty result changes nothing.
    ''' </summary>
    Private Sub LoadAdvance(ByVal arslno As String)
        Try
            Dim bll As New IPAdmissionBLL
            Dim dt As New DataTable
            Dim _recentbll As New ReceiptEntryBLL

            dt = bll.AdvanceDetails(arslno)
            If dt.Rows.Count > 0 Then
                btnPrint.Visible = True
                BtDelete.Visible = True
                ' Making the print and delete buttons visible shifts the layout, so the save
                ' button gets a left margin.
                btSave.Style.Add("margin-left", "18%")
                txtPatientID.Text = dt.Rows(0)("PT_NO").ToString()
                ptname.Value = dt.Rows(0)("PTC_PTNAME").ToString()
                age.Value = dt.Rows(0)("ptn_yearage").ToString() & " Yrs," & _
                            dt.Rows(0)("ptn_monthage").ToString() & " Months," & _
                            dt.Rows(0)("ptn_dayage").ToString() & " Days"

                address.Value = dt.Rows(0)("ptc_loadd1").ToString() & "," & Environment.NewLine & _
                                        dt.Rows(0)("ptc_loadd2").ToString()
                address2.Value = dt.Rows(0)("PTC_LOADD3").ToString() & "," & Environment.NewLine & _
                                        dt.Rows(0)("PTC_LOADD4").ToString()

                gender.Value = dt.Rows(0)("ptc_sex").ToString()
                mobile.Value = IIf(IsDBNull(dt.Rows(0)("ptc_mobile").ToString()), "", dt.Rows(0)("ptc_mobile").ToString())
                lblRoom.Value = IIf(IsDBNull(dt.Rows(0)("RMC_ALIAS").ToString()), "", dt.Rows(0)("RMC_ALIAS").ToString())
                lblBed.Value = IIf(IsDBNull(dt.Rows(0)("BDC_NO").ToString()), "", dt.Rows(0)("BDC_NO").ToString())
                advno.InnerText = dt.Rows(0)("AR_no").ToString()
                advdate.InnerText = dt.Rows(0)("ARD_DATE").ToString()
                lbladmdate.Value = dt.Rows(0)("IPD_DATE").ToString()
                advtotal.InnerText = FormatNumber(dt.Rows(0)("ARN_AMOUNT").ToString().Replace(",", ""), decimalCount)

                ' The original amount is kept so UpdateAdvanceEntry and DeleteAdvanceEntry can log
                ' it as the "before" value.
                hdnapcbefore.Value = FormatNumber(dt.Rows(0)("ARN_AMOUNT").ToString(), decimalCount)
                hdIpNo.Value = dt.Rows(0)("IP_NO").ToString()
                hdnadvno.Value = dt.Rows(0)("AR_no").ToString()
                hdnarslno.Value = arslno
                hdnarcancel.Value = dt.Rows(0)("ARC_CANCEL").ToString()
                hdArcRefund.Value = dt.Rows(0)("ARN_REFUND").ToString()
                ' Loads the minimum-advance limit and the permission flag for this patient.
                ' GetAmountLimit reads txtPatientID, which must be filled by this point.
                GetAmountLimit()

                If hdnarcancel.Value = "C" Then
                    lblCancel.InnerText = "Cancelled!"
                    lblCancel.Visible = True
                    BtDelete.Visible = False
                    btnPrint.Visible = False
                    _genFun.RunScript(Me, "$('#txtPatientID').attr('disabled', 'disabled');", True)
                End If
                hdnarcfinyear.Value = dt.Rows(0)("ARc_finyear").ToString()
                hdnedit.Value = "E"


                ' A cheque block is loaded only when the row has a cheque number. Otherwise the
                ' cheque fields are cleared, with the amount set to "0.00" so later "has cheque"
                ' tests read it as absent.
                If Not (dt.Rows(0)("ARC_CHEQUNO").ToString()) = "" Then
                    txtChequeDDAmt.Value = FormatNumber(IIf(Not dt.Rows(0)("arn_cheque").ToString() = "", _
                                                            dt.Rows(0)("arn_cheque").ToString().Replace(",", ""), 0), decimalCount)
                    txtInstrumentNo.Text = dt.Rows(0)("ARC_CHEQUNO").ToString()
                    txtDateOnInstrument.Text = dt.Rows(0)("ARC_CHEQDATE").ToString()
                    txtBankName.Text = dt.Rows(0)("ARC_BANK").ToString()
                    txtReference.Text = dt.Rows(0)("arc_ref").ToString()
                Else
                    txtChequeDDAmt.Value = "0.00"
                    txtInstrumentNo.Text = ""
                    txtDateOnInstrument.Text = ""
                    txtBankName.Text = ""
                    txtReference.Text = ""
                End If

                If Not (dt.Rows(0)("arc_cardno").ToString()) = "" Then
                    txtCardAmt.Value = FormatNumber(IIf(Not dt.Rows(0)("ARN_CARD").ToString() = "", dt.Rows(0)("ARN_CARD").ToString(), 0), decimalCount)
                    txtCardNo.Text = dt.Rows(0)("arc_cardno").ToString()
                    txtCreditCardName.Text = dt.Rows(0)("arc_cardname").ToString()
                    txtReceiptNo.Text = dt.Rows(0)("arc_cardappcode").ToString()

                    txtAuthCode.Text = dt.Rows(0)("ARC_CCAUTHCODE").ToString()
                    txtCardExpDate.Text = dt.Rows(0)("ard_expdate").ToString()

                Else
                    txtCardAmt.Value = "0.00"
                    txtCardNo.Text = ""
                    txtCreditCardName.Text = ""
                    txtReceiptNo.Text = ""
                    txtCardExpDate.Text = ""
                End If

                If Not (dt.Rows(0)("arn_cash").ToString()) = "" Then
                    txtCashAmt.Value = FormatNumber(IIf(Not dt.Rows(0)("arn_cash").ToString() = "", dt.Rows(0)("arn_cash").ToString(), 0), decimalCount)
                Else
                    txtCashAmt.Value = "0.00"
                End If

                ' Val returns 0 for empty or non-numeric text, so only a positive transfer amount
                ' fills the transfer fields.
                If Val(dt.Rows(0)("arN_NEFT").ToString()) > 0 Then
                    txtBanktnsfrAmnt.Text = FormatNumber(IIf(Not dt.Rows(0)("arN_NEFT").ToString() = "", dt.Rows(0)("arN_NEFT").ToString(), 0), decimalCount)
                    txtTransferDate.Text = dt.Rows(0)("arD_NEFTDATE").ToString()
                    txtReferenceNo.Text = dt.Rows(0)("arC_NEFTREFNO").ToString()
                Else
                    txtBanktnsfrAmnt.Text = ""
                    txtTransferDate.Text = ""
                    txtReferenceNo.Text = ""
                End If

                DdlDepositBank.SelectedValue = dt.Rows(0)("arC_HOSBKCCODE").ToString()
                ' Overwrites the transfer amount set above with the formatted arN_NEFT value, or
                ' with a formatted zero when it is DBNull. The "0.00" tests that follow see a
                ' formatted number, not an empty string.
                txtBanktnsfrAmnt.Text = FormatNumber(IIf(IsDBNull(dt.Rows(0)("arN_NEFT")), "0", dt.Rows(0)("arN_NEFT")).ToString())
                Ddlswipemachine.SelectedValue = dt.Rows(0)("SW_CODE").ToString()
                Ddlbankpayment.SelectedValue = dt.Rows(0)("BP_CODE").ToString()

                ' Sets the client enable state from which amount is non-zero. Card turns on the
                ' swipe machine list and turns off the bank lists. A transfer turns on the bank
                ' lists. Otherwise the swipe machine list is disabled.
                If Not txtCardAmt.Value = "0.00" Then
                    _genFun.RunScript(Me, "$('#Ddlswipemachine').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#Ddlbankpayment').attr('disabled', 'disabled');", True)
                    _genFun.RunScript(Me, "$('#DdlDepositBank').attr('disabled', 'disabled');", True)
                ElseIf Not txtBanktnsfrAmnt.Text = "0.00" Then
                    _genFun.RunScript(Me, "$('#Ddlbankpayment').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#DdlDepositBank').removeAttr('disabled');", True)
                Else
                    _genFun.RunScript(Me, "$('#Ddlswipemachine').attr('disabled', 'disabled');", True)
                End If

                If dt.Rows(0)("ARC_CANCEL").ToString() = "C" Then
                    lblCancel.Visible = True
                    lblCancel.InnerText = "Cancelled"
                    _genFun.RunScript(Me, "$('#txtPatientID').attr('disabled', 'disabled');", True)
                End If
                ' Shows the currency row and loads the currency name, notation and rate for the
                ' saved currency code. The exchange amount is shown as notation, a space, then the
                ' saved value.
                If hidCurrency.Value = "Y" Then
                    trCurrency.Visible = True
                    hidCrCode.Value = dt.Rows(0)("ARC_CRCODE").ToString()
                    Dim dt3 As New DataTable
                    dt3 = bll.GetCurrencyDetails(hidCrCode.Value)
                    If dt3.Rows.Count > 0 Then
                        hidNotation.Value = dt3.Rows(0)("Cr_Notation").ToString()
                        txtCurrency.Value = dt3.Rows(0)("Cr_Name").ToString()
                        hidExchRate.Value = dt3.Rows(0)("Cr_Rate").ToString()
                    End If
                    txtExchAmt.Value = hidNotation.Value & " " & dt.Rows(0)("ARN_EXRATE").ToString()
                End If

                chkIncDisbill.Checked = IIf(dt.Rows(0)("ARC_DISBILLONLY").ToString() = "Y", True, False)

                ' A non-empty discharge serial means the patient is discharged. The form is made
                ' read-only, save and delete are hidden, and hidDmcSlno is set to "Y" so
                ' btnShowHistory_Click keeps the fields locked. A cancelled advance gets no
                ' further change here, and any other advance gets the client's edit-mode
                ' disabling.
                If Not dt.Rows(0)("dmc_slno").ToString() = "" Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Patient already discharged. Cannot edit ');", True)
                    DisableControls()
                    _genFun.RunScript(Me, "$('#txtPatientID').attr('disabled', 'disabled');", True)
                    btSave.Visible = False
                    BtDelete.Visible = False
                    hidDmcSlno.Value = "Y"
                ElseIf hdnarcancel.Value = "C" Then
                Else
                    _genFun.RunScript(Me, "DisableTextBoxesOnEdit();", True)
                End If
                Dim Advdate1 As Date
                _genFun.ConvertToDate(advdate.InnerText, Advdate1, "dd/MM/yyyy hh:mm:ss tt")
                Dim cashclosedone As String
                cashclosedone = _recentbll.Getcashclosehospital(Session("HoCode").ToString())
                Dim chkcashclosed As String
                If cashclosedone = "Y" Then
                    chkcashclosed = bll.ChkcashclosedoneY(Session("UserCode").ToString(), hdnarslno.Value, Advdate1)
                Else
                    chkcashclosed = bll.ChkcashclosedoneN(Session("IpCounter").ToString(), hdnarslno.Value)
                End If

                If Convert.ToDouble(chkcashclosed) > 0 Then
                    _genFun.RunScript(Me, "ShowError1('Warning','Cash close done. Cannot edit');", False)
                    btSave.Visible = False
                End If

                txtDescription.InnerText = dt.Rows(0)("ARC_DESCRIPTION").ToString()
                txtPanCard.Text = dt.Rows(0)("Arc_Pan").ToString()

            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Server handler that cancels the loaded advance. It refuses in this order: when
    ''' CheckDischargeStatus returns "N", which is reported as already discharged; when the advance
    ''' is cancelled; after cash close; and when any refund exists. Only then does it call
    ''' DeleteAdvanceEntry, which sends mode "D".
    ''' </summary>
    Protected Sub btHidDelete_ServerClick(sender As Object, e As EventArgs) Handles btHidDelete.ServerClick
        Dim bll As New IPAdmissionBLL
        Dim ipno As String
        Dim advDate As DateTime
        Dim _recentbll As New ReceiptEntryBLL

        ipno = hdIpNo.Value
        Dim dischargeStatus As String = bll.CheckDischargeStatus(ipno, Session("HoCode").ToString())
        If dischargeStatus = "N" Then
            RunScript("ShowError1('Info','Patient already discharged .Cannot Delete ')")
            Exit Sub
        ElseIf hdnarcancel.Value = "C" Then
            RunScript("ShowError1('Info','IP Advance already cancelled cannot Delete. ')")
            Exit Sub
        End If
        _genFun.ConvertToDate(Me.advdate.InnerText, advDate, "dd/MM/yyyy hh:mm:ss tt")
        Dim cashclosedone As String
        cashclosedone = _recentbll.Getcashclosehospital(Session("HoCode").ToString())
        Dim chkcashclosed As String
        If cashclosedone = "Y" Then
            chkcashclosed = bll.ChkcashclosedoneY(Session("UserCode").ToString(), hdnarslno.Value, advDate)
        Else
            chkcashclosed = bll.ChkcashclosedoneN(Session("IpCounter").ToString(), hdnarslno.Value)
        End If
        ' The cash-close and refund checks expect numeric strings, and any count above zero blocks
        ' the delete. This handler has no Try, so a non-numeric result throws to the page.
        If Convert.ToDouble(chkcashclosed) > 0 Then
            _genFun.RunScript(Me, "ShowError1('Warning','Cash close done.Cannot Delete');", False)
            Exit Sub
        End If
        Dim refundcheck As String = bll.CheckAdvanceRefund(hdnarslno.Value)
        If Convert.ToDouble(refundcheck) > 0 Then
            _genFun.RunScript(Me, "ShowError1('Warning','Advance refunded.Cannot Delete');", False)
            Exit Sub
        End If
        Dim Setvalue As String = DeleteAdvanceEntry()
        ' On success the form is cleared and a new advance date and number are fetched. Print and
        ' delete are hidden because no saved advance is loaded any more. hdnedit is not reset
        ' here.
        If Setvalue = "True" Then
            RunScript("PreventText();dateload();")
            Clear()
            Me.advdate.InnerText = bll.GetAdvDate()
            advno.InnerText = bll.GetAdvNo(Session("IpCounter"))
            Dim alert As String = "ShowError1('Info','Data deleted successfully ')"
            ' Registered directly with a timestamp-plus-Rnd key, in the same way as RunScript.
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), (Date.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(10))), alert, True)

            btnPrint.Visible = False
            BtDelete.Visible = False
        ElseIf Setvalue = "False" Then
            RunScript("ShowError1('Info','Data cannot be Deleted. ')")
            Exit Sub
        Else
            _genFun.RunScript(Me, "ShowError1('Warning','" & System.Web.HttpUtility.JavaScriptStringEncode(Setvalue) & "');", False)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Binds the advance history of the loaded IP number to the repeater, then writes the totals
    ''' into the footer labels. The history panel is made visible only on this response. Without an
    ''' IP number in hdIpNo, it only warns and focuses the patient box.
    ''' </summary>
    Protected Sub btnShowHistory_Click(sender As Object, e As EventArgs) Handles btnShowHistory.Click

        Dim dtAdvHistory As New DataTable
        Dim advBll As New IPAdmissionBLL

        Dim criteria As New Criteria
        Dim hospitalBll As New HospitalBLL
        Dim HospDto As New HospitalDto

        HospDto = hospitalBll.Retrieve(criteria)(0)
        ' decimalCount is refreshed before DataBind. rptAdvanceHistory_ItemDataBound runs during
        ' DataBind and formats each row with it.
        decimalCount = HospDto.HospitalDecimal

        Dim strIpno As String = hdIpNo.Value

        If Not strIpno = "" Then

            dtAdvHistory = advBll.GetAdvanceHistory(strIpno)

            rptAdvanceHistory.DataSource = dtAdvHistory
            rptAdvanceHistory.DataBind()

            Dim totAdvance As Decimal = 0.0
            Dim refundAdvance As Decimal = 0.0
            Dim actualAdvance As Decimal = 0.0
            Dim balance As Decimal = 0.0

            Dim i As Integer
            ' Rows whose ind column is "Advance" add to the total, and every other row adds to the
            ' refunds. For example, advances of 5000 and 2000 with a refund of 1500 give total
            ' 7000, refund 1500 and balance 5500.
            For i = 0 To dtAdvHistory.Rows.Count - 1
                If dtAdvHistory.Rows(i)("ind").ToString() = "Advance" Then
                    totAdvance = totAdvance + Convert.ToDecimal(dtAdvHistory.Rows(i)("AdvAmnt").ToString()) 'Total advance
                Else
                    refundAdvance = refundAdvance + Convert.ToDecimal(dtAdvHistory.Rows(i)("AdvAmnt").ToString())  'Adv Refund
                End If
            Next
            actualAdvance = FormatNumber(totAdvance, decimalCount)
            balance = FormatNumber((actualAdvance - refundAdvance), decimalCount)
            refundAdvance = FormatNumber(refundAdvance, decimalCount)

            ' The last child control of the repeater is taken as the footer item, so the footer
            ' template must exist and must hold the three labels, or FindControl returns Nothing
            ' and the cast fails.
            With rptAdvanceHistory.Controls(rptAdvanceHistory.Controls.Count - 1).Controls(0)
                DirectCast(.FindControl("lblTotalAdvance"), Label).Text = actualAdvance
                DirectCast(.FindControl("lblRefundAdvance"), Label).Text = refundAdvance
                DirectCast(.FindControl("lblBalance"), Label).Text = balance
            End With

            DivAdvHistory.Visible = True

            ' Unless the advance is discharged or cancelled, the postback's client enable state is
            ' rebuilt. Otherwise the fields stay disabled.
            If Not hidDmcSlno.Value = "Y" And Not hdnarcancel.Value = "C" Then
                ApplyStyleForMandatoryEntries()
            Else
                _genFun.RunScript(Me, "$('#txtPatientID').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "DisableTextBoxes();", True)
            End If
        Else
            RunScript("ShowError1('Warning','Select any patient ')")
            RunScript("$('#txtPatientID').focus();")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Formats the amount label of each data row, including alternating rows, to decimalCount
    ''' places. The label must hold numeric text, or Convert.ToDecimal throws. Because the value
    ''' passes through a Decimal, the label shows plain digits with fixed decimal places, such as
    ''' "1234.50".
    ''' </summary>
    Protected Sub rptAdvanceHistory_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles rptAdvanceHistory.ItemDataBound

        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then

            Dim AdvAmnt As Decimal = Convert.ToDecimal(CType(e.Item.FindControl("lblamt"), Label).Text)
            AdvAmnt = FormatNumber(AdvAmnt, decimalCount)
            CType(e.Item.FindControl("lblamt"), Label).Text = AdvAmnt

        End If

    End Sub

    ''' <summary>
    ''' Sends the user to the print page with the advance serial number in hdnarslno, which is empty
    ''' unless an advance was loaded or just saved. CallFrom=PB is passed on.
    ''' </summary>
    Protected Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim ReqCode As String = hdnarslno.Value

        If Request("CallFrom") = "PB" Then
            Response.Redirect("../IP/PrintAdvance.aspx?ReqType=IP_PrintBill&CallFrom=PB&arslno=" & ReqCode)
        Else
            Response.Redirect("../IP/PrintAdvance.aspx?ReqType=IP_PrintBill&arslno=" & ReqCode)
        End If

    End Sub

    ''' <summary>
    ''' Server button used by the client to refresh the amount limit after the patient changes.
    ''' </summary>
    Protected Sub BtnGetAmntLimit_ServerClick(sender As Object, e As EventArgs) Handles BtnGetAmntLimit.ServerClick
        GetAmountLimit()
    End Sub
    ''' <summary>
    ''' Sets hdMinAmount from the patient's current IP admission and sets hdAllowMinAdvance from the
    ''' user's IP menu rights. Both are hidden fields read on the client.
    ''' </summary>
    Private Sub GetAmountLimit()

        Dim _MenuBLL As New MenuBLL
        Dim _Mainbll As New IPAdmissionBLL
        Dim _dt As New DataTable
        Dim _dtmin As New DataTable
        Dim ptNo As String = txtPatientID.Text
        Dim ip As String
        ip = _Mainbll.findIpno(ptNo, Session("HoCode"))
        If Not ip = "" Then
            _dtmin = _Mainbll.GetAdvanceAmountLimit(ip)
        End If

        ' With no IP number, or no limit row, hdMinAmount keeps its earlier value.
        If _dtmin.Rows.Count > 0 Then
            hdMinAmount.Value = _dtmin.Rows(0)("MinAmnt").ToString
        End If
        _dt = _MenuBLL.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "IP", "S", "")
        ' "Y" is set when any menu row is ALLOW_ADVANCE_AMOUNT. "N" is set only when the user has
        ' no menu rows at all, so rows without that entry leave the earlier value in place.
        If _dt.Rows.Count > 0 Then
            For i As Integer = 0 To _dt.Rows.Count - 1
                If (_dt.Rows(i)("CMENU_UNIQUEID").ToString = "ALLOW_ADVANCE_AMOUNT") Then
                    hdAllowMinAdvance.Value = "Y"
                End If
            Next
        Else
            hdAllowMinAdvance.Value = "N"
        End If
        _genFun.RunScript(Me, "dateload();", False)
    End Sub
    ''' <summary>
    ''' Client-side enabling and disabling is lost on each postback, so this re-emits scripts from
    ''' the current amounts. Each payment kind counts as present when its text is not exactly
    ''' "0.00". The PAN field becomes mandatory once the total reaches the PAN limit. Errors are
    ''' only logged.
    ''' </summary>
    Private Sub ApplyStyleForMandatoryEntries()
        Try
            If hdnedit.Value = "E" Then
                _genFun.RunScript(Me, "$('#txtPatientID').attr('disabled', 'disabled');", True)
            End If

            'To activate pan card field in case the total amount is more panLimit
            Dim TotalAmount As Decimal = Convert.ToDouble(IIf(Not txtCashAmt.Value = "", txtCashAmt.Value, 0)) + Convert.ToDouble(IIf(Not txtChequeDDAmt.Value = "", txtChequeDDAmt.Value, 0)) + Convert.ToDouble(IIf(Not txtCardAmt.Value = "", txtCardAmt.Value, 0)) + Convert.ToDouble(IIf(Not txtBanktnsfrAmnt.Text = "", txtBanktnsfrAmnt.Text, 0))
            ' The PAN check runs only when hidPan holds a positive limit. For example, a limit of
            ' 50000 with cash 30000 and card 20000 gives a total of 50000, which is enough to mark
            ' PAN mandatory.
            If Convert.ToDouble(IIf(hidPan.Value = "", "0", hidPan.Value)) > 0 AndAlso Convert.ToDouble(TotalAmount) >= Convert.ToDouble(hidPan.Value) Then '<---Get PanLimit
                _genFun.RunScript(Me, "$('#txtPanCard').addClass('AppSearchText Mandatory');", True)
            End If

            If Not txtCashAmt.Value = "0.00" Then
                _genFun.RunScript(Me, "$('#txtCashAmt').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtCurrency').removeAttr('disabled');", True)
                ' With cash present and every other kind at "0.00", all other amount boxes stay
                ' open. If another kind is also present, only the two remaining kinds are
                ' re-enabled. This matches the blocks below, which disable the rival kinds.
                If txtCardAmt.Value = "0.00" And txtChequeDDAmt.Value = "0.00" And txtBanktnsfrAmnt.Text = "0.00" Then
                    _genFun.RunScript(Me, "$('#txtCardAmt').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtBanktnsfrAmnt').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtChequeDDAmt').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtCurrency').removeAttr('disabled');", True)
                ElseIf Not txtCardAmt.Value = "0.00" Then
                    _genFun.RunScript(Me, "$('#txtBanktnsfrAmnt').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtChequeDDAmt').removeAttr('disabled');", True)
                ElseIf Not txtChequeDDAmt.Value = "0.00" Then
                    _genFun.RunScript(Me, "$('#txtCardAmt').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtBanktnsfrAmnt').removeAttr('disabled');", True)
                ElseIf Not txtBanktnsfrAmnt.Text = "0.00" Then
                    _genFun.RunScript(Me, "$('#txtCardAmt').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtChequeDDAmt').removeAttr('disabled');", True)
                End If
            Else
                _genFun.RunScript(Me, "$('#txtCashAmt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCurrency').attr('disabled', 'disabled');", True)
            End If

            ' A cheque amount makes the instrument number and date mandatory. It disables the card
            ' and transfer inputs and enables the depositing bank list, which
            ' btnadvsav_ServerClick requires for cheques.
            If Not txtChequeDDAmt.Value = "0.00" Then
                _genFun.RunScript(Me, "$('#txtCashAmt').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtCurrency').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtInstrumentNo').addClass('AppSearchText Mandatory');", True)
                _genFun.RunScript(Me, "$('#txtDateOnInstrument').addClass('AppSearchText Mandatory');", True)
                _genFun.RunScript(Me, "$('#txtCardAmt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCardNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCreditCardName').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtAuthCode').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtReceiptNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCardExpDate').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtBanktnsfrAmnt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtTransferDate').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtReferenceNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtBank').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#DdlDepositBank').removeAttr('disabled');", True)
            End If

            ' A card amount makes the card number mandatory. The expiry box is enabled and
            ' mandatory for flag "Y", enabled only for "N", and disabled for any other value.
            ' Cheque and transfer inputs are disabled and the swipe machine list is enabled.
            If Not txtCardAmt.Value = "0.00" Then
                _genFun.RunScript(Me, "$('#txtCashAmt').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtCurrency').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtCardNo').addClass('AppSearchText Mandatory');", True)
                If hdnExpdtflag.Value = "Y" Then
                    _genFun.RunScript(Me, "$('#txtCardExpDate').removeAttr('disabled');", True)
                    _genFun.RunScript(Me, "$('#txtCardExpDate').addClass('AppSearchText Mandatory');", True)
                ElseIf hdnExpdtflag.Value = "N" Then
                    _genFun.RunScript(Me, "$('#txtCardExpDate').removeAttr('disabled');", True)
                Else
                    _genFun.RunScript(Me, "$('#txtCardExpDate').attr('disabled', 'disabled');", True)
                End If
                _genFun.RunScript(Me, "$('#txtChequeDDAmt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtInstrumentNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtDateOnInstrument').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtBankName').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtReference').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtBanktnsfrAmnt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtTransferDate').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtReferenceNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtBank').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#Ddlswipemachine').removeAttr('disabled');", True)
            End If

            ' A transfer amount marks the date, reference and bank as mandatory, disables the card
            ' and cheque inputs, and enables the bank payment and depositing bank lists that
            ' btnadvsav_ServerClick requires.
            If Not txtBanktnsfrAmnt.Text = "0.00" Then
                _genFun.RunScript(Me, "$('#txtCashAmt').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtCurrency').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#txtTransferDate').addClass('AppSearchText Mandatory');", True)
                _genFun.RunScript(Me, "$('#txtReferenceNo').addClass('AppSearchText Mandatory');", True)
                _genFun.RunScript(Me, "$('#txtBank').addClass('AppSearchText Mandatory');", True)
                _genFun.RunScript(Me, "$('#txtCardAmt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCardNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCreditCardName').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtAuthCode').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtReceiptNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtCardExpDate').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtChequeDDAmt').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtInstrumentNo').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtDateOnInstrument').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtBankName').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#txtReference').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#Ddlbankpayment').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#DdlDepositBank').removeAttr('disabled');", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Page method that returns the bank code for a swipe machine under the key "Bkc_Code". It
    ''' returns Nothing after logging when the lookup throws, including when paramData has no
    ''' "swcode" key.
    ''' </summary>
    <WebMethod()>
    Public Shared Function Getswipemachine(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim data = New Dictionary(Of String, String)()
        Dim iBll As New IPAdmissionBLL()
        Dim _genFun As New GenFunction
        Dim swcode As String = ""
        Try
            Dim swc As String = paramData("swcode")
            ' The client can send the literal text "undefined" when no machine is chosen. That
            ' text is replaced with an empty string before the lookup.
            If swc = "undefined" Then
                swc = ""
            End If
            swcode = iBll.GetSwipemachinesdefault(swc)
            data.Add("Bkc_Code", swcode)
            Return data
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return Nothing
        End Try
    End Function
End Class
