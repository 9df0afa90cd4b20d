Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>One audit row: who changed or cancelled which document, before and after.</summary>
    Public Class ApplogDto
        ''' <summary>
        ''' Each property is written, in declaration order, to the matching app_log column by
        ''' SaveAdvanceEntry's edit and cancel paths.
        ''' </summary>
        Public Property APC_MODULE As String
        Public Property APC_TYPE As String
        Public Property APC_DOCNO As String
        ''' <summary>
        ''' Left unset, this stays Date.MinValue, which Db stores as NULL.
        ''' </summary>
        Public Property APD_DOCDATE As Date
        Public Property APC_ACTION As String
        ''' <summary>
        ''' The before and after texts are stored exactly as given; nothing here builds them.
        ''' </summary>
        Public Property APC_BEFORE As String
        Public Property APC_AFTER As String
        Public Property APC_REASON As String
        Public Property PT_NO As String
        Public Property US_CODE As String
        Public Property CREATED_US_CODE As String
        Public Property apc_mhcode As String
        Public Property APC_MACHINE As String
        Public Property APC_OSUSER As String
        Public Property APC_MODULEFROM As String
    End Class
End Namespace
