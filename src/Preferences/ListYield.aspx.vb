Imports POSMySQL
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient

Imports System.Data
Imports System.Text
Imports System.Web

Public Class ListYield
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Database helper whose EstablishConnection supplies the connection used by every query on
    ''' this page.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' Shared by Page_Load, ShowReport and GetListYield, so the report must be built before
    ''' Page_Load's Finally block closes it.
    ''' </summary>
    Dim objCnn As New MySqlConnection
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            objCnn = objDB.EstablishConnection
            ' Postbacks skip both the delete and the report, so the table is rebuilt only on a
            ' fresh GET.
            If Page.IsPostBack = False Then
                ' Any op value, not only "del", leads to the delete below; the delete links built
                ' in ShowReport send op=del.
                If Not Request.QueryString("op") Is Nothing Then
                    Dim materialID As Integer
                    ' Only an integer is ever placed into the DELETE text; a missing or
                    ' non-numeric MaterialID skips the delete and the list is still shown.
                    If Integer.TryParse(Request.QueryString("MaterialID"), materialID) Then
                        Dim strQuery As String = "DELETE FROM MaterialYieldSetting WHERE MaterialID=" & materialID
                        objDB.sqlExecute(strQuery, objCnn)
                    End If
                End If

                ' Runs after the delete, so a removed material is already gone from the list.
                ShowReport()
            End If
        Catch ex As Exception
            ' The colspan of 8 matches the eight cells ShowReport writes for each row.
            lbResultText.Text = "<tr><td colspan=""8"">The yield settings could not be read or changed.</td></tr>"
        Finally
            objCnn.Close()
        End Try
    End Sub
    Public Sub ShowReport()
        Dim strResult As New StringBuilder
        Dim dt As DataTable = GetListYield()
        ' With no rows the builder stays empty and the check below leaves lbResultText unchanged.
        If dt.Rows.Count > 0 Then

            For ind As Integer = 0 To dt.Rows.Count - 1
                strResult.Append("<tr>")
                ' Rows are numbered from 1, so index 0 shows "1.".
                strResult.Append("<td style=""text-align:center;"">" & ind + 1 & ".</td>")
                strResult.Append("<td>" & HttpUtility.HtmlEncode(dt.Rows(ind).Item("MaterialCode").ToString()) & "</td>")
                strResult.Append("<td>" & HttpUtility.HtmlEncode(dt.Rows(ind).Item("MaterialName").ToString()) & "</td>")
                ' The "#,##0.00" format turns 1234.5 into "1,234.50".
                strResult.Append("<td style=""text-align:center;"">" & Format(dt.Rows(ind).Item("YieldLargeAmount"), "#,##0.00") & "</td>")
                strResult.Append("<td style=""text-align:center;"">" & Format(dt.Rows(ind).Item("ReceiveLargeAmount"), "#,##0.00") & "</td>")
                strResult.Append("<td>" & HttpUtility.HtmlEncode(dt.Rows(ind).Item("unitlargename").ToString()) & "</td>")

                strResult.Append("<td style=""text-align:center;""><a title=""Edit""  href=""../Preferences/AddYield.aspx?op=1&groupid=" _
                                         & dt.Rows(ind).Item("MaterialGroupID") & "&deptid=" & dt.Rows(ind).Item("MaterialDeptID") _
                                         & "&materialid=" & dt.Rows(ind).Item("MaterialID") & "&unitid=" & dt.Rows(ind).Item("MaterialUnitLargeID") _
                                         & """><img src=""../images/BackOffice/edit.png""></a></td>")
                ' The name sits inside a JavaScript string inside an HTML attribute, so it is
                ' JavaScript-encoded first and attribute-encoded second.
                strResult.Append("<td  style=""text-align:center;""><a title=""Delete"" onClick=""javascript:return confirm('Do you want to remove Material : " _
                                         & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(dt.Rows(ind).Item("MaterialName").ToString())) & "?')"" href=""../Preferences/ListYield.aspx?op=del&materialid=" & dt.Rows(ind).Item("MaterialID") _
                                         & """><img src=""../images/BackOffice/delete.png""></a></td>")
                strResult.Append("</tr>")

            Next
        End If

        If strResult.ToString <> "" Then
            lbResultText.Text = strResult.ToString
        End If

    End Sub
    Function GetListYield() As DataTable
        ' Inner joins list only materials that have a yield setting, a department, a group and a
        ' matching large unit; with no ORDER BY the rows come back in whatever order the database
        ' returns.
        Dim strQuery As String = "SELECT " _
                 & "g.MaterialGroupID,d.MaterialDeptID,m.MaterialID,m.MaterialCode,m.MaterialName, " _
                 & "mm.ReceiveLargeAmount,mm.YieldLargeAmount,mm.MaterialUnitLargeID, ul.unitlargename  FROM materialgroup g " _
                 & "INNER JOIN materialdept d ON g.MaterialGroupID=d.MaterialGroupID " _
                 & "INNER JOIN materials m ON d.MaterialDeptID=m.MaterialDeptID " _
                 & "INNER JOIN MaterialYieldSetting mm ON m.MaterialID=mm.MaterialID  " _
                 & "INNER JOIN unitlarge ul ON mm.MaterialUnitLargeID=ul.UnitLargeID"
        Return objDB.List(strQuery, objCnn)
    End Function

End Class
