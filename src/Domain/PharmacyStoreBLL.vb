Namespace Cylaza.Mediware.CAS.Domain
    ' The pharmacy store's data on MariaDB, through the connection string "PharmacyStore" of Web.config.
    Public Class PharmacyStoreBLL
        Private Const EnquiryColumns As String = "SELECT quotenquirymast.QE_NO, quotenquirymast.QEC_SLNO, DATE_FORMAT(quotenquirymast.QED_DATE, '%d/%m/%Y') AS QED_DATE, " &
            "quotenquirymast.SU_CODE, supplier.SUC_NAME, quotenquirymast.QEC_REMARKS, quotenquirymast.QEC_CANCEL"
        Private Const EnquiryTables As String = " FROM quotenquirymast JOIN supplier ON supplier.SU_CODE = quotenquirymast.SU_CODE"

        ''' <summary>
        ''' Opens a new connection on every call, and the caller owns it. Each method here closes
        ''' its connection by disposing it at the end of a Using block.
        ''' </summary>
        Private Function Connect() As MySqlConnector.MySqlConnection
            ' When Web.config has no "PharmacyStore" entry, ConnectionStrings returns Nothing, so
            ' reading ConnectionString throws before any query runs.
            Dim con As New MySqlConnector.MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("PharmacyStore").ConnectionString)
            con.Open()
            Return con
        End Function

        ' The command with its values as the parameters @p0, @p1, ...
        Private Function Command(ByVal con As MySqlConnector.MySqlConnection, ByVal tran As MySqlConnector.MySqlTransaction, ByVal sql As String, ByVal ParamArray values() As Object) As MySqlConnector.MySqlCommand
            ' Fill passes tran as Nothing. The saving and cancelling methods pass the transaction
            ' they opened on con, because MySqlConnector rejects a command on that connection that
            ' lacks its open transaction.
            Dim cmd As New MySqlConnector.MySqlCommand(sql, con, tran)
            For i As Integer = 0 To values.Length - 1
                ' Names follow position in values, so the SQL must number its placeholders by
                ' argument order. For example, the third value always binds to @p2.
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Runs a query on its own connection and returns all rows. A query that matches nothing
        ''' gives a table with its columns but no rows.
        ''' </summary>
        Private Function Fill(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' The Using disposes the adapter first and then the connection, after Fill has read
            ' every row.
            Using con = Connect(), adapter As New MySqlConnector.MySqlDataAdapter(Command(con, Nothing, sql, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ' The store's next enquiry number, six digits.
        Public Function GetQuotationEnquiryNo(ByVal stCode As String, ByVal hoCode As String) As String
            ' CAST makes MAX compare numbers rather than text, so '000010' beats '000009'. IFNULL
            ' makes a store with no enquiries start at 1. For example, a highest QE_NO of '000041'
            ' gives 42.
            Dim dt As DataTable = Fill("SELECT IFNULL(MAX(CAST(QE_NO AS UNSIGNED)), 0) + 1 FROM quotenquirymast WHERE ST_CODE = @p0 AND MH_CODE = @p1", stCode, hoCode)
            ' The "000000" format only pads on the left, so 42 becomes "000042" but 1000000 keeps
            ' all seven digits.
            Return CLng(dt.Rows(0)(0)).ToString("000000")
        End Function

        ' The items whose name holds the word, for the item lookup.
        Public Function GetItemsByName(ByVal word As String) As DataTable
            ' CONCAT puts the wildcards around the bound word, so the word stays a parameter. An
            ' empty word matches every item, and only the first 20 by name come back.
            Return Fill("SELECT IT_CODE, ITC_DESC FROM item WHERE ITC_DESC LIKE CONCAT('%', @p0, '%') ORDER BY ITC_DESC LIMIT 20", word)
        End Function

        ' The store's suppliers whose name holds the word, for the supplier lookup.
        Public Function GetSupplierByName(ByVal stCode As String, ByVal word As String) As DataTable
            Return Fill("SELECT SU_CODE, SUC_NAME FROM supplier WHERE ST_CODE = @p0 AND SUC_NAME LIKE CONCAT('%', @p1, '%') ORDER BY SUC_NAME LIMIT 20", stCode, word)
        End Function

        ''' <summary>
        ''' Every supplier of the store in name order, without the 20-row limit of the lookup.
        ''' </summary>
        Public Function GetAllSupplier(ByVal stCode As String) As DataTable
            Return Fill("SELECT SU_CODE, SUC_NAME FROM supplier WHERE ST_CODE = @p0 ORDER BY SUC_NAME", stCode)
        End Function

        ' The enquiry with its lines; strCondition is appended to the WHERE clause.
        Public Function GetEnquiryDetails(ByVal strCondition As String) As DataTable
            ' Returns one row per enquiry line, with the header columns repeated on each. qtyType
            ' maps B to Box, P to Pack, and any other code or NULL to No, while ITC_PURTYPE keeps
            ' the raw code. WHERE 1 = 1 lets an empty strCondition, or one starting with AND,
            ' follow unchanged. No values are bound, so strCondition can use no @p placeholders.
            Return Fill(EnquiryColumns & ", item.IT_CODE, item.ITC_DESC, quotenquirydtls.QDN_QTY AS Qty, " &
                "CASE quotenquirydtls.QDC_PURTYPE WHEN 'B' THEN 'Box' WHEN 'P' THEN 'Pack' ELSE 'No' END AS qtyType, quotenquirydtls.QDC_PURTYPE AS ITC_PURTYPE" &
                EnquiryTables & " JOIN quotenquirydtls ON quotenquirydtls.QEC_SLNO = quotenquirymast.QEC_SLNO JOIN item ON item.IT_CODE = quotenquirydtls.IT_CODE" &
                " WHERE 1 = 1 " & strCondition & " ORDER BY quotenquirydtls.QDN_SLNO")
        End Function

        ' The enquiries that match strCondition, on enqDate unless it is New Date.
        Public Function GetEnquiryMaster(ByVal enqDate As Date, ByVal strCondition As String) As DataTable
            ' New Date is the "no date" marker. The appended filter binds @p0, so strCondition
            ' itself must not use @p0.
            If enqDate <> New Date Then strCondition &= " AND quotenquirymast.QED_DATE = @p0"
            ' enqDate.Date is passed on every call, so the argument list does not depend on the
            ' branch above.
            Return Fill(EnquiryColumns & EnquiryTables & " WHERE 1 = 1 " & strCondition & " ORDER BY quotenquirymast.QEC_SLNO", enqDate.Date)
        End Function

        ' Saves one enquiry per supplier of masterlist, each with the lines of itemlist; an enquiry with qec_slno is updated
        ' and its lines replaced. Returns the first enquiry's QEC_SLNO, or "False".
        Public Function SaveQuotationEnquiry(ByVal dto As QuotationEnquiryDto) As String
            ' "False" is both the failure result and the "nothing saved yet" marker. An empty
            ' masterlist commits nothing and returns "False".
            Dim firstSlno As String = "False"
            ' One transaction covers the headers and lines of every supplier, so either all of
            ' them are stored or none are.
            Using con = Connect(), tran = con.BeginTransaction()
                Try
                    For Each mst As QuotationEnquiryMstDto In dto.masterlist
                        Dim slno As String = mst.qec_slno
                        ' Nothing or empty means a new header. QED_DATE then comes from the
                        ' server's CURDATE, not from the client.
                        If String.IsNullOrEmpty(slno) Then
                            Dim cmd = Command(con, tran, "INSERT INTO quotenquirymast (QE_NO, QED_DATE, ST_CODE, SU_CODE, MH_CODE, US_CODE, QEC_REMARKS, QEC_CANCEL) " &
                                "VALUES (@p0, CURDATE(), @p1, @p2, @p3, @p4, @p5, @p6)", mst.qe_no, mst.st_code, mst.su_code, mst.mh_code, mst.us_code, mst.qec_remarks, mst.qec_cancel)
                            cmd.ExecuteNonQuery()
                            ' The key MySQL generated for this insert becomes the QEC_SLNO under
                            ' which the lines below are written.
                            slno = CStr(cmd.LastInsertedId)
                        Else
                            ' An existing enquiry only changes its remarks and edit reason; its
                            ' number, supplier and date stay as saved. Its old lines are then
                            ' deleted so that the loop below replaces them instead of adding to
                            ' them.
                            Command(con, tran, "UPDATE quotenquirymast SET QEC_REMARKS = @p0, QEC_EDITREASON = @p1 WHERE QEC_SLNO = @p2", mst.qec_remarks, mst.editreason, slno).ExecuteNonQuery()
                            Command(con, tran, "DELETE FROM quotenquirydtls WHERE QEC_SLNO = @p0", slno).ExecuteNonQuery()
                        End If
                        ' Numbering restarts at 1 for each supplier, and the same itemlist is
                        ' written under every supplier. For example, two suppliers and three items
                        ' make six detail rows, numbered 1 to 3 twice.
                        Dim line As Integer = 0
                        For Each dtl As QuotationEnquiryDtlsDto In dto.itemlist
                            line += 1
                            Command(con, tran, "INSERT INTO quotenquirydtls (QEC_SLNO, QDN_SLNO, IT_CODE, QDN_QTY, QDC_PURTYPE, QEC_CANCEL) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                slno, line, dtl.it_code, dtl.qdn_qty, dtl.qdc_purtype, dtl.qec_cancel).ExecuteNonQuery()
                        Next
                        ' Only the first supplier's serial is kept for the caller.
                        If firstSlno = "False" Then firstSlno = slno
                    Next
                    tran.Commit()
                Catch ex As Exception
                    ' Undoes every header and line written so far. The exception is logged and not
                    ' rethrown, so callers only see "False".
                    tran.Rollback()
                    Call New Core.GenFunction().AddToLogFile("Method : SaveQuotationEnquiry , Exception: " & ex.Message, ex, "", "")
                    Return "False"
                End Try
            End Using
            Return firstSlno
        End Function

        ' Marks the enquiry cancelled with its reason; returns its QEC_SLNO, or "False".
        Public Function CancelQuotationEnquiry(ByVal slno As String, ByVal reason As String) As String
            Using con = Connect(), tran = con.BeginTransaction()
                ' Binding goes by name, so slno still fills @p0 and reason fills @p1 even though
                ' @p1 comes first in the text. count is the number of header rows the statement
                ' reports.
                Dim count As Integer = Command(con, tran, "UPDATE quotenquirymast SET QEC_CANCEL = 'Y', QEC_CANCELREASON = @p1 WHERE QEC_SLNO = @p0", slno, reason).ExecuteNonQuery()
                ' The lines are marked in the same transaction as the header. This still runs and
                ' commits when count is zero.
                Command(con, tran, "UPDATE quotenquirydtls SET QEC_CANCEL = 'Y' WHERE QEC_SLNO = @p0", slno).ExecuteNonQuery()
                tran.Commit()
                ' Returning inside the Using disposes the transaction and the connection after the
                ' commit.
                Return If(count > 0, slno, "False")
            End Using
        End Function

        ''' <summary>
        ''' Reads the whole inventorysettings table with no filter; the caller chooses which row to
        ''' use.
        ''' </summary>
        Public Function GetInventorySettingsForHospital() As DataTable
            Return Fill("SELECT HON_DECIMAL FROM inventorysettings")
        End Function
    End Class
End Namespace
