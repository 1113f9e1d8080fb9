Namespace Cylaza.Mediware.CAS.Domain
    ' One enquiry number: an enquiry per supplier in masterlist, each with the lines of itemlist.
    Public Class QuotationEnquiryDto
        ''' <summary>
        ''' SaveQuotationEnquiry writes one quotenquirymast row for each entry.
        ''' </summary>
        Public Property masterlist As List(Of QuotationEnquiryMstDto)
        ''' <summary>
        ''' Written under every enquiry of masterlist, numbered from 1 in list order.
        ''' </summary>
        Public Property itemlist As List(Of QuotationEnquiryDtlsDto)
    End Class

    Public Class QuotationEnquiryMstDto
        ''' <summary>
        ''' Nothing or empty makes SaveQuotationEnquiry insert a new enquiry; otherwise it picks the
        ''' enquiry to update.
        ''' </summary>
        Public Property qec_slno As String
        Public Property qe_no As String
        Public Property st_code As String
        Public Property su_code As String
        Public Property qec_remarks As String
        Public Property us_code As String
        Public Property mh_code As String
        Public Property qec_cancel As String
        ''' <summary>
        ''' Stored only when an existing enquiry is updated.
        ''' </summary>
        Public Property editreason As String
    End Class

    Public Class QuotationEnquiryDtlsDto
        Public Property it_code As String
        ''' <summary>
        ''' B reads back as Box, P as Pack, and any other code as No.
        ''' </summary>
        Public Property qdc_purtype As String
        Public Property qdn_qty As Double
        Public Property qec_cancel As String
    End Class
End Namespace
