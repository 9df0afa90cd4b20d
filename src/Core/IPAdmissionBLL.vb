Imports System.Globalization
Imports Mono.Data.Sqlite
Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class IPAdmissionBLL
        Public Function CheckCreditcardExpdt() As String
            ' The hospital is taken from the session, or the lowest code when there is none. The
            ' result is "" when the value is NULL or there is no row.
            Return Db.Text("SELECT hoc_cardexpdt FROM hospital WHERE ho_code = @p0", Db.SessionHoCode())
        End Function

        Public Function GetPanLimit(ByVal hoCode As String) As Decimal
            ' A missing hospital row gives Nothing, which CDec turns into 0. A NULL limit gives
            ' DBNull, and CDec throws on that.
            Return CDec(Db.Scalar("SELECT hon_panlimit FROM hospital WHERE ho_code = @p0", hoCode))
        End Function

        Public Function GetAdvDate() As String
            ' This shares OPAdvanceBLL's format, dd/MM/yyyy hh:mm:ss tt, which is exactly the
            ' format SaveAdvanceEntry parses back with ParseExact on insert.
            Return New OPAdvanceBLL().GetAdvDate()
        End Function

        Public Function GetAdvNo(ByVal ipCounter As String) As String
            ' Numbers run per counter: the highest ar_no plus one, and "1" when the counter has no
            ' advances yet. For example, a highest value of 41 gives "42".
            Return Db.Text("SELECT IFNULL(MAX(ar_no), 0) + 1 FROM ip_advance WHERE cn_code = @p0", ipCounter)
        End Function

        Public Function GetBank() As DataTable
            Return Db.Table("SELECT bkc_code AS BKC_CODE, bkc_desc AS BKC_DESC FROM bank ORDER BY bkc_desc")
        End Function

        Public Function GetBankPaymentDetails() As DataTable
            Return Db.Table("SELECT bp_code, bpc_paytypes FROM bank_payment ORDER BY bpc_paytypes")
        End Function

        Public Function GetSwipemachines() As DataTable
            ' Sw_Code joins bank and machine codes as "bank,machine", the same form AdvanceDetails
            ' returns in SW_CODE. That lets a stored advance's machine be matched against this
            ' list.
            Return Db.Table("SELECT bkc_code || ',' || sw_code AS Sw_Code, swc_desc AS Swc_Desc FROM swipe_machine ORDER BY swc_desc")
        End Function

        Public Function GetSwipemachinesdefault(ByVal swCode As String) As String
            ' This takes the bare sw_code, not the combined "bank,machine" value from
            ' GetSwipemachines. It gives "" for an unknown machine.
            Return Db.Text("SELECT bkc_code FROM swipe_machine WHERE sw_code = @p0", swCode)
        End Function

        Public Function GetCurrencyConversionDetails(ByVal hoCode As String) As String
            Return Db.Text("SELECT hoc_currency FROM hospital WHERE ho_code = @p0", hoCode)
        End Function

        Public Function GetCurrencyDetails(ByVal crCode As String) As DataTable
            Return Db.Table("SELECT cr_notation AS Cr_Notation, cr_name AS Cr_Name, cr_rate AS Cr_Rate FROM currency WHERE cr_code = @p0", crCode)
        End Function

        Public Function findIpno(ByVal ptNo As String, ByVal hoCode As String) As String
            ' This picks the newest admission, by ipd_date, that has no dmc_slno; that is the
            ' state CheckDischargeStatus reports as "Y". It gives "" when the patient has no such
            ' admission in that hospital.
            Return Db.Text("SELECT ip_no FROM ip_admission WHERE pt_no = @p0 AND ho_code = @p1 AND dmc_slno IS NULL ORDER BY ipd_date DESC LIMIT 1", ptNo, hoCode)
        End Function

        Public Function findValidPtno(ByVal ptNo As String) As String
            ' The comparison uses the column's own collation, whereas PatientNumberConvert forces
            ' NOCASE. An unknown number gives "".
            Return Db.Text("SELECT pt_no FROM patient WHERE pt_no = @p0", ptNo)
        End Function

        Public Function GetPatientInfo(ByVal ptNo As String, ByVal hoCode As String) As DataTable
            ' This gives at most one row, from the newest open admission in that hospital, and
            ' zero rows when there is none. A missing photo comes back as "", and ipd_date is left
            ' unformatted, unlike in AdvanceDetails.
            Return Db.Table("SELECT IFNULL(p.ptc_photo, '') AS PtPhoto, h.hoc_photopath AS path, p.ptc_ptname, p.ptc_sex, " &
                            "p.ptn_yearage, p.ptn_monthage, p.ptn_dayage, p.ptc_loadd1, p.ptc_loadd2, p.ptc_loadd3, p.ptc_loadd4, p.ptc_mobile, " &
                            "a.dmc_slno AS DMC_SLNO, a.bdc_no AS BDC_NO, a.rmc_alias AS RMC_ALIAS, a.ipd_date AS IPD_DATE " &
                            "FROM patient p JOIN ip_admission a ON a.pt_no = p.pt_no JOIN hospital h ON h.ho_code = a.ho_code " &
                            "WHERE p.pt_no = @p0 AND a.ho_code = @p1 AND a.dmc_slno IS NULL ORDER BY a.ipd_date DESC LIMIT 1", ptNo, hoCode)
        End Function

        Public Function GetAdvSlNo(ByVal year As Integer, ByVal hoCode As String) As String
            Dim prefix As String = hoCode & year
            ' The numeric tail after the prefix is read for every serial that starts with the
            ' prefix, and the highest is kept, or 0 when there are none. LIKE treats % and _ in
            ' hoCode as wildcards.
            Dim last As Object = Db.Scalar("SELECT IFNULL(MAX(CAST(substr(arc_slno, length(@p0) + 1) AS INTEGER)), 0) FROM ip_advance WHERE arc_slno LIKE @p0 || '%'", prefix)
            ' The next tail is padded to six digits: a highest tail of 41 gives prefix & "000042".
            ' Past 999999 the tail grows longer than six digits.
            Return prefix & (CLng(last) + 1).ToString("000000")
        End Function

        ''' <summary>
        ''' Mode "S" inserts, "E" edits and "D" cancels. The result is "True", "False" (nothing
        ''' changed, or an unknown mode) or an exception message, so callers must compare it with
        ''' "True" rather than catch errors.
        ''' </summary>
        Public Function SaveAdvanceEntry(ByVal dto As IPAdvanceDTO, ByVal applog As ApplogDto, ByVal mode As String) As String
            Try
                Using con As SqliteConnection = Db.Open(), tx As SqliteTransaction = con.BeginTransaction()
                    Dim count As Integer
                    Select Case mode
                        Case "S"
                            ' AdvDate must match dd/MM/yyyy hh:mm:ss tt, or ParseExact throws and
                            ' its message is returned. arc_cancel is stored as "" rather than
                            ' NULL, because in SQLite NULL <> 'C' is not true, and a NULL there
                            ' would keep the edit and cancel statements from ever matching the
                            ' row.
                            count = Db.Execute(tx, "INSERT INTO ip_advance (arc_slno, ar_no, ard_date, arc_finyear, ho_code, cn_code, us_code, pt_no, ip_no, " &
                                "arn_cash, arn_cheque, arc_chequno, arc_cheqdate, arc_bank, arc_ref, arn_card, arc_cardno, arc_cardname, ard_expdate, " &
                                "arc_cardappcode, arc_ccauthcode, sw_code, arc_hosbkccode, bp_code, arn_neft, arc_neftrefno, ard_neftdate, arn_amount, " &
                                "arc_description, arc_crcode, arn_exrate, arc_disbillonly, arc_pan, arc_cancel) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, " &
                                "@p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, " &
                                "@p28, @p29, @p30, @p31, @p32, '')",
                                dto.SLNO, dto.AdvNO, Date.ParseExact(dto.AdvDate, "dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture), dto.FinYear,
                                dto.MH_CODE, dto.CN_CODE, dto.US_CODE, dto.PT_NO, dto.IPNO,
                                dto.CashAmount, dto.CheqAmount, dto.CheqNo, dto.CheqDate, dto.Bank, dto.Chqref, dto.CardAmount, dto.CardNo, dto.CardName, dto.CardExpDate,
                                dto.ARC_CARDAPPCODE, dto.CCAuthCode, dto.sw_code, dto.ARC_HOSBKCCODE, dto.bp_code, Db.Amount(dto.ARN_NEFT), dto.ARC_NEFTREFNO, dto.ARD_NEFTDATE,
                                dto.TotAdvAmount, dto.AdvDescription, dto.ARC_CRCODE, Db.Amount(dto.ARN_EXRATE), dto.ARC_DISBILLONLY, dto.Arc_Pan)
                        Case "E"
                            ' @p0 (SLNO) is used only in the WHERE clause, and the edit never
                            ' changes the number, date, patient or admission. A cancelled row does
                            ' not match, so editing it gives "False". @p11, arc_cardappcode, is
                            ' filled from AdvReciept.
                            count = Db.Execute(tx, "UPDATE ip_advance SET arn_cash = @p1, arn_cheque = @p2, arc_chequno = @p3, arc_cheqdate = @p4, arc_bank = @p5, " &
                                "arc_ref = @p6, arn_card = @p7, arc_cardno = @p8, arc_cardname = @p9, ard_expdate = @p10, arc_cardappcode = @p11, " &
                                "arc_ccauthcode = @p12, sw_code = @p13, arc_hosbkccode = @p14, bp_code = @p15, arn_neft = @p16, arc_neftrefno = @p17, " &
                                "ard_neftdate = @p18, arn_amount = @p19, arc_description = @p20, arc_crcode = @p21, arn_exrate = @p22, " &
                                "arc_disbillonly = @p23, arc_pan = @p24 WHERE arc_slno = @p0 AND arc_cancel <> 'C'",
                                dto.SLNO, dto.CashAmount, dto.CheqAmount, dto.CheqNo, dto.CheqDate, dto.Bank,
                                dto.Chqref, dto.CardAmount, dto.CardNo, dto.CardName, dto.CardExpDate, dto.AdvReciept,
                                dto.CCAuthCode, dto.sw_code, dto.ARC_HOSBKCCODE, dto.bp_code, Db.Amount(dto.ARN_NEFT), dto.ARC_NEFTREFNO,
                                dto.ARD_NEFTDATE, dto.TotAdvAmount, dto.AdvDescription, dto.ARC_CRCODE, Db.Amount(dto.ARN_EXRATE),
                                dto.ARC_DISBILLONLY, dto.Arc_Pan)
                        Case "D"
                            ' Cancelling marks the row rather than deleting it. A second cancel
                            ' matches no row and so returns "False".
                            count = Db.Execute(tx, "UPDATE ip_advance SET arc_cancel = 'C' WHERE arc_slno = @p0 AND arc_cancel <> 'C'", dto.SLNO)
                    End Select
                    ' Returning here skips the audit row. The Using blocks then dispose the
                    ' uncommitted transaction, which rolls it back.
                    If count = 0 Then Return "False"
                    ' Edits and cancels write their audit row in the same transaction, so the
                    ' change and its log commit together or not at all. Inserts are not logged. A
                    ' Nothing applog throws here, which rolls the change back and returns the
                    ' error text.
                    If mode <> "S" Then
                        Db.Execute(tx, "INSERT INTO app_log (apc_module, apc_type, apc_docno, apd_docdate, apc_action, apc_before, apc_after, apc_reason, " &
                            "pt_no, us_code, created_us_code, apc_mhcode, apc_machine, apc_osuser, apc_modulefrom, apd_logdate) " &
                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15)",
                            applog.APC_MODULE, applog.APC_TYPE, applog.APC_DOCNO, applog.APD_DOCDATE, applog.APC_ACTION, applog.APC_BEFORE,
                            applog.APC_AFTER, applog.APC_REASON, applog.PT_NO, applog.US_CODE, applog.CREATED_US_CODE, applog.apc_mhcode,
                            applog.APC_MACHINE, applog.APC_OSUSER, applog.APC_MODULEFROM, DateTime.Now)
                    End If
                    tx.Commit()
                    Return "True"
                End Using
            Catch ex As Exception
                ' The Using blocks have already disposed the transaction by this point, so nothing
                ' is committed.
                Return ex.Message
            End Try
        End Function

        Public Function AdvanceDetails(ByVal arSlNo As String) As DataTable
            ' The inner joins drop an advance whose patient or admission row is missing, while the
            ' LEFT JOIN keeps advances with no machine, giving SW_CODE "0". Empty bank or payment
            ' codes read as "0", NULL dates as "", and ARN_REFUND is the refund total, or 0.
            Return Db.Table("SELECT a.pt_no AS PT_NO, p.ptc_ptname AS PTC_PTNAME, p.ptn_yearage, p.ptn_monthage, p.ptn_dayage, " &
                "p.ptc_loadd1, p.ptc_loadd2, p.ptc_loadd3, p.ptc_loadd4, p.ptc_mobile, " &
                "CASE p.ptc_sex WHEN 'M' THEN 'Male' WHEN 'F' THEN 'Female' WHEN 'T' THEN 'Transgender' ELSE 'Other' END AS ptc_sex, " &
                "d.rmc_alias AS RMC_ALIAS, d.bdc_no AS BDC_NO, d.dmc_slno, " & Db.DateTimeText("d.ipd_date") & " AS IPD_DATE, " &
                "a.ar_no AS AR_no, " & Db.DateTimeText("a.ard_date") & " AS ARD_DATE, a.arc_finyear AS ARc_finyear, a.ip_no AS IP_NO, " &
                "a.arn_amount AS ARN_AMOUNT, a.arc_cancel AS ARC_CANCEL, " &
                "(SELECT IFNULL(SUM(r.rfn_amount), 0) FROM ip_refund r WHERE r.arc_slno = a.arc_slno) AS ARN_REFUND, " &
                "a.arn_cash, a.arn_cheque, IFNULL(a.arc_chequno, '') AS ARC_CHEQUNO, IFNULL(strftime('%d/%m/%Y', a.arc_cheqdate), '') AS ARC_CHEQDATE, " &
                "a.arc_bank AS ARC_BANK, a.arc_ref, a.arn_card AS ARN_CARD, IFNULL(a.arc_cardno, '') AS arc_cardno, a.arc_cardname, a.arc_cardappcode, " &
                "a.arc_ccauthcode AS ARC_CCAUTHCODE, IFNULL(strftime('%d/%m/%Y', a.ard_expdate), '') AS ard_expdate, " &
                "a.arn_neft AS arN_NEFT, IFNULL(strftime('%d/%m/%Y', a.ard_neftdate), '') AS arD_NEFTDATE, a.arc_neftrefno AS arC_NEFTREFNO, " &
                "IFNULL(NULLIF(a.arc_hosbkccode, ''), '0') AS arC_HOSBKCCODE, " &
                "CASE WHEN s.sw_code IS NULL THEN '0' ELSE s.bkc_code || ',' || s.sw_code END AS SW_CODE, " &
                "IFNULL(NULLIF(a.bp_code, ''), '0') AS BP_CODE, " &
                "a.arc_crcode AS ARC_CRCODE, a.arn_exrate AS ARN_EXRATE, a.arc_disbillonly AS ARC_DISBILLONLY, " &
                "a.arc_description AS ARC_DESCRIPTION, a.arc_pan AS Arc_Pan " &
                "FROM ip_advance a JOIN patient p ON p.pt_no = a.pt_no JOIN ip_admission d ON d.ip_no = a.ip_no " &
                "LEFT JOIN swipe_machine s ON s.sw_code = a.sw_code WHERE a.arc_slno = @p0", arSlNo)
        End Function

        Public Function ChkcashclosedoneY(ByVal userCode As String, ByVal arSlNo As String, ByVal advDate As Date) As String
            ' This counts the user's cash closes dated on advDate and at or after the advance's
            ' stored date. "0" means the user has not yet closed cash over this advance.
            Return Db.Text("SELECT COUNT(*) FROM cash_close c JOIN ip_advance a ON c.ccd_date >= a.ard_date " &
                           "WHERE a.arc_slno = @p1 AND c.us_code = @p0 AND date(c.ccd_date) = date(@p2)", userCode, arSlNo, advDate)
        End Function

        Public Function ChkcashclosedoneN(ByVal ipCounter As String, ByVal arSlNo As String) As String
            ' This is the per-counter form of ChkcashclosedoneY and checks closes on any day,
            ' matching the "Y"/"N" choice returned by Getcashclosehospital.
            Return Db.Text("SELECT COUNT(*) FROM cash_close c JOIN ip_advance a ON c.ccd_date >= a.ard_date " &
                           "WHERE a.arc_slno = @p1 AND c.cn_code = @p0", ipCounter, arSlNo)
        End Function

        Public Function CheckDischargeStatus(ByVal ipNo As String, ByVal hoCode As String) As String
            ' The result is "Y" while dmc_slno is NULL and "N" once it is set. It is "" when the
            ' admission is not in that hospital.
            Return Db.Text("SELECT CASE WHEN dmc_slno IS NULL THEN 'Y' ELSE 'N' END FROM ip_admission WHERE ip_no = @p0 AND ho_code = @p1", ipNo, hoCode)
        End Function

        Public Function CheckAdvanceRefund(ByVal arSlNo As String) As String
            ' The refund total comes back as text, "0" when there are no refunds.
            Return Db.Text("SELECT IFNULL(SUM(rfn_amount), 0) FROM ip_refund WHERE arc_slno = @p0", arSlNo)
        End Function

        Public Function GetAdvanceHistory(ByVal ipNo As String) As DataTable
            ' Rows are sorted on the raw stored date, which sorts in time order as yyyy-MM-dd
            ' text, and only then formatted for display. Cancelled advances are left out, but
            ' refunds are listed whatever the state of their advance.
            Return Db.Table("SELECT ind, " & Db.DateTimeText("d") & " AS ArdDate, AdvNo, refNo, AdvAmnt FROM (" &
                "SELECT 'Advance' AS ind, a.ard_date AS d, CAST(a.ar_no AS TEXT) AS AdvNo, a.arc_slno AS refNo, a.arn_amount AS AdvAmnt " &
                "FROM ip_advance a WHERE a.ip_no = @p0 AND a.arc_cancel <> 'C' " &
                "UNION ALL SELECT 'Refund', r.rfd_date, r.rf_no, r.arc_slno, r.rfn_amount " &
                "FROM ip_refund r JOIN ip_advance a ON a.arc_slno = r.arc_slno WHERE a.ip_no = @p0) ORDER BY d", ipNo)
        End Function

        Public Function GetAdvanceAmountLimit(ByVal ipNo As String) As DataTable
            ' The LEFT JOIN gives 0 when the hospital sets no minimum. An unknown ip_no gives no
            ' row, and several minimum rows for one hospital give several rows.
            Return Db.Table("SELECT IFNULL(m.man_amount, 0) AS MinAmnt FROM ip_admission a LEFT JOIN ip_minadvance m ON m.ho_code = a.ho_code WHERE a.ip_no = @p0", ipNo)
        End Function
    End Class
End Namespace
