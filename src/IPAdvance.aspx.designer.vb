Partial Public Class IP_IPAdvance

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''divLoadMessage control.
    '''</summary>
    Protected WithEvents divLoadMessage As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''CallingPageDivSearch control.
    '''</summary>
    Protected WithEvents CallingPageDivSearch As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hidOpnKey control.
    '''</summary>
    Protected WithEvents hidOpnKey As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidMode control.
    '''</summary>
    Protected WithEvents hidMode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdAllowMinAdvance control.
    '''</summary>
    Protected WithEvents hdAllowMinAdvance As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdMinAmount control.
    '''</summary>
    Protected WithEvents hdMinAmount As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txtPatientID control.
    '''</summary>
    Protected WithEvents txtPatientID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''divimgSearch control.
    '''</summary>
    Protected WithEvents divimgSearch As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''imgPhoto control.
    '''</summary>
    Protected WithEvents imgPhoto As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''ptname control.
    '''</summary>
    Protected WithEvents ptname As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''gender control.
    '''</summary>
    Protected WithEvents gender As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''age control.
    '''</summary>
    Protected WithEvents age As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''address control.
    '''</summary>
    Protected WithEvents address As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''address2 control.
    '''</summary>
    Protected WithEvents address2 As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''mobile control.
    '''</summary>
    Protected WithEvents mobile As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''lblRoom control.
    '''</summary>
    Protected WithEvents lblRoom As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''lblBed control.
    '''</summary>
    Protected WithEvents lblBed As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''lbladmdate control.
    '''</summary>
    Protected WithEvents lbladmdate As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''advno control.
    '''</summary>
    Protected WithEvents advno As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hdnarslno control.
    '''</summary>
    Protected WithEvents hdnarslno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnarcancel control.
    '''</summary>
    Protected WithEvents hdnarcancel As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnarcfinyear control.
    '''</summary>
    Protected WithEvents hdnarcfinyear As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFinYear control.
    '''</summary>
    Protected WithEvents hdnFinYear As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnedit control.
    '''</summary>
    Protected WithEvents hdnedit As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnadvno control.
    '''</summary>
    Protected WithEvents hdnadvno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdIpNo control.
    '''</summary>
    Protected WithEvents hdIpNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdArcRefund control.
    '''</summary>
    Protected WithEvents hdArcRefund As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdIpCounter control.
    '''</summary>
    Protected WithEvents hdIpCounter As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hfswaipeMachineCode control.
    '''</summary>
    Protected WithEvents hfswaipeMachineCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hfswcode control.
    '''</summary>
    Protected WithEvents hfswcode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnswipe control.
    '''</summary>
    Protected WithEvents hdnswipe As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''advdate control.
    '''</summary>
    Protected WithEvents advdate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''advtotal control.
    '''</summary>
    Protected WithEvents advtotal As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hdnapcbefore control.
    '''</summary>
    Protected WithEvents hdnapcbefore As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnreason control.
    '''</summary>
    Protected WithEvents hdnreason As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnauthcode control.
    '''</summary>
    Protected WithEvents hdnauthcode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCurrency control.
    '''</summary>
    Protected WithEvents hidCurrency As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCrCode control.
    '''</summary>
    Protected WithEvents hidCrCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidNotation control.
    '''</summary>
    Protected WithEvents hidNotation As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidExchAmt control.
    '''</summary>
    Protected WithEvents hidExchAmt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidExchRate control.
    '''</summary>
    Protected WithEvents hidExchRate As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCash control.
    '''</summary>
    Protected WithEvents hidCash As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidPan control.
    '''</summary>
    Protected WithEvents hidPan As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidFrom control.
    '''</summary>
    Protected WithEvents hidFrom As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDmcSlno control.
    '''</summary>
    Protected WithEvents hidDmcSlno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txtCashAmt control.
    '''</summary>
    Protected WithEvents txtCashAmt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtCurrency control.
    '''</summary>
    Protected WithEvents txtCurrency As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtExchAmt control.
    '''</summary>
    Protected WithEvents txtExchAmt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''trCurrency control.
    '''</summary>
    Protected WithEvents trCurrency As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''lblCancel control.
    '''</summary>
    Protected WithEvents lblCancel As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtChequeDDAmt control.
    '''</summary>
    Protected WithEvents txtChequeDDAmt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtInstrumentNo control.
    '''</summary>
    Protected WithEvents txtInstrumentNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDateOnInstrument control.
    '''</summary>
    Protected WithEvents txtDateOnInstrument As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBankName control.
    '''</summary>
    Protected WithEvents txtBankName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtReference control.
    '''</summary>
    Protected WithEvents txtReference As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCardAmt control.
    '''</summary>
    Protected WithEvents txtCardAmt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtCardNo control.
    '''</summary>
    Protected WithEvents txtCardNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCreditCardName control.
    '''</summary>
    Protected WithEvents txtCreditCardName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAuthCode control.
    '''</summary>
    Protected WithEvents txtAuthCode As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtReceiptNo control.
    '''</summary>
    Protected WithEvents txtReceiptNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtCardExpDate control.
    '''</summary>
    Protected WithEvents txtCardExpDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''hdnExpdtflag control.
    '''</summary>
    Protected WithEvents hdnExpdtflag As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Ddlswipemachine control.
    '''</summary>
    Protected WithEvents Ddlswipemachine As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtBanktnsfrAmnt control.
    '''</summary>
    Protected WithEvents txtBanktnsfrAmnt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTransferDate control.
    '''</summary>
    Protected WithEvents txtTransferDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtReferenceNo control.
    '''</summary>
    Protected WithEvents txtReferenceNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnShowHistory control.
    '''</summary>
    Protected WithEvents btnShowHistory As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Ddlbankpayment control.
    '''</summary>
    Protected WithEvents Ddlbankpayment As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtDescription control.
    '''</summary>
    Protected WithEvents txtDescription As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''DdlDepositBank control.
    '''</summary>
    Protected WithEvents DdlDepositBank As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkIncDisbill control.
    '''</summary>
    Protected WithEvents chkIncDisbill As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtPanCard control.
    '''</summary>
    Protected WithEvents txtPanCard As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btHidDelete control.
    '''</summary>
    Protected WithEvents btHidDelete As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtDelete control.
    '''</summary>
    Protected WithEvents BtDelete As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnSearch control.
    '''</summary>
    Protected WithEvents btnSearch As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnPrint control.
    '''</summary>
    Protected WithEvents btnPrint As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btSave control.
    '''</summary>
    Protected WithEvents btSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnClose control.
    '''</summary>
    Protected WithEvents btnClose As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btnadvsav control.
    '''</summary>
    Protected WithEvents btnadvsav As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnGetAmntLimit control.
    '''</summary>
    Protected WithEvents BtnGetAmntLimit As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtreason control.
    '''</summary>
    Protected WithEvents txtreason As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rptAdvanceHistory control.
    '''</summary>
    Protected WithEvents rptAdvanceHistory As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''update1 control.
    '''</summary>
    Protected WithEvents update1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''DivAdvHistory control.
    '''</summary>
    Protected WithEvents DivAdvHistory As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
