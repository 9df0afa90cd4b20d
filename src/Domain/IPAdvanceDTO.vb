Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>One in-patient advance as the advance entry screen saves, updates or cancels it.</summary>
    Public Class IPAdvanceDTO
        ''' <summary>
        ''' This is the arc_slno key made by GetAdvSlNo. Edits and cancels find the row by this
        ''' value alone.
        ''' </summary>
        Public Property SLNO As String
        Public Property AdvNO As String
        ''' <summary>
        ''' This is text in dd/MM/yyyy hh:mm:ss tt form, parsed only on insert; edits ignore it.
        ''' </summary>
        Public Property AdvDate As String
        Public Property AdvType As String
        Public Property FinYear As String
        Public Property PT_NO As String
        Public Property IPNO As String
        Public Property CashAmount As Decimal
        Public Property CheqAmount As Decimal
        Public Property CheqNo As String
        ''' <summary>
        ''' Left unset, this stays Date.MinValue and is stored as NULL. CardExpDate and ARD_NEFTDATE
        ''' work the same way.
        ''' </summary>
        Public Property CheqDate As Date
        Public Property Bank As String
        Public Property Chqref As String
        Public Property Ipc_Banktranstype As String
        Public Property CardAmount As Decimal
        Public Property CardNo As String
        Public Property CardName As String
        Public Property CardExpDate As Date
        Public Property CCAuthCode As String
        Public Property ARC_CARDAPPCODE As String
        ''' <summary>
        ''' On edit this value, not ARC_CARDAPPCODE, is written to arc_cardappcode.
        ''' </summary>
        Public Property AdvReciept As String
        Public Property sw_code As String
        Public Property ARC_HOSBKCCODE As String
        Public Property bp_code As String
        ''' <summary>
        ''' This is kept as typed text. Db.Amount stores "" as NULL and otherwise converts it with
        ''' CDec, so non-numeric text fails the save. ARN_EXRATE works the same way.
        ''' </summary>
        Public Property ARN_NEFT As String
        Public Property ARC_NEFTREFNO As String
        Public Property ARD_NEFTDATE As Date
        Public Property TotAdvAmount As Decimal
        Public Property AdvRefund As Decimal
        Public Property ARD_SETTLED As Decimal
        Public Property AdvDescription As String
        Public Property ARC_CRCODE As String
        Public Property ARN_EXRATE As String
        Public Property ARC_DISBILLONLY As String
        Public Property Arc_Pan As String
        Public Property US_CODE As String
        Public Property CN_CODE As String
        ''' <summary>
        ''' On insert this becomes the row's ho_code.
        ''' </summary>
        Public Property MH_CODE As String
        Public Property Cancel As String
    End Class
End Namespace
