' Lets a user create or change a material's yield setting, which is a received amount and a
' yielded amount in a large unit, stored in MaterialYieldSetting. Four drop-down lists cascade
' from material group to department to material to unit. Each Show method fills one list from its
' Get query, and each selection handler refills the lists below the one that changed. When the
' query string carries op, the page preloads an existing setting, locks the first three lists and
' shows Update instead of Save. All queries share one MySQL connection opened in Page_Load and
' closed in the Unload handler.
Imports POSMySQL
Public Class AddYield
    Inherits System.Web.UI.Page
    Dim objDB As New POSControl.CDBUtil
    ''' <summary>
    ''' Replaced on every request by the connection from EstablishConnection, which every Get,
    ''' Create and Edit method passes to objDB.
    ''' </summary>
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Stays 0 unless the query string carries op; GetMaterials reads it to decide whether
    ''' materials that already have a setting are offered.
    ''' </summary>
    Dim op As Integer = 0

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objCnn = objDB.EstablishConnection
        ' CInt raises an exception when op is not numeric, so a malformed link fails the page
        ' load.
        If Request.QueryString("op") IsNot Nothing Then : op = CInt(Request.QueryString("op")) : End If

        ' On postbacks the lists are left as they are, and only the selection handlers rebuild
        ' them.
        If Not Me.Page.IsPostBack Then
            ShowMaterialGroup()
            ' Each call reads the value just bound by the previous one, so the order group,
            ' department, material, unit must be kept. If a group has no departments, the
            ' placeholder's 0 flows down, and GetMaterials(0) then lists materials from every
            ' department because its filter is skipped.
            ShowMaterialDept(CInt(ddlmaterialgroup.SelectedValue))
            ShowMaterials(CInt(ddlmaterialdept.SelectedValue))
            ShowUnitName(CInt(ddlMaterial.SelectedValue))
            ' Edit mode: the list links pass the ids of the setting being edited.
            If Request.QueryString("op") IsNot Nothing Then
                Dim _list As DataTable, groupId, deptId, materialId, unitId As Integer
                groupId = CInt(Request.QueryString("groupid"))
                deptId = CInt(Request.QueryString("deptid"))
                materialId = CInt(Request.QueryString("materialid"))
                unitId = CInt(Request.QueryString("unitId"))

                btnUpdate.Visible = True
                btnSave.Visible = False

                ' Each level is selected before the next is refilled from that id, repeating the
                ' cascade with the ids from the query string.
                ddlmaterialgroup.SelectedValue = groupId
                ShowMaterialDept(groupId)
                ddlmaterialdept.SelectedValue = deptId
                ' With a non-zero op, GetMaterials takes its second branch, so the material being
                ' edited is listed even though it already has a setting.
                ShowMaterials(deptId)
                ddlMaterial.SelectedValue = materialId
                ShowUnitName(materialId)
                ddlUnitName.SelectedValue = unitId

                ' Rows(0) needs at least one row. If the material has no setting, or the join
                ' chain misses a row, the table is empty and the indexing throws.
                _list = GetListYield(materialId)
                txtReceiveQty.Text = _list.Rows(0).Item("ReceiveLargeAmount")
                txtYieldQty.Text = _list.Rows(0).Item("YieldLargeAmount")

                ' MaterialID is the key EditMaterialYield updates by, so only the unit and amounts
                ' stay editable.
                ddlmaterialgroup.Enabled = False
                ddlmaterialdept.Enabled = False
                ddlMaterial.Enabled = False
            End If
        End If
    End Sub

    Sub ShowMaterialGroup()
        Dim _list As DataTable = GetMaterialGroup()
        If _list.Rows.Count > 0 Then
            ddlmaterialgroup.DataTextField = "materialgroupname"
            ddlmaterialgroup.DataValueField = "materialgroupid"
            ddlmaterialgroup.DataSource = _list
            ddlmaterialgroup.DataBind()
        Else
            ' The placeholder's value 0 makes GetMaterialDept drop its group filter.
            ddlmaterialgroup.Items.Insert(0, "-- เลือกกลุ่มวัตถุดิบ --")
            ddlmaterialgroup.Items(0).Value = 0
        End If
    End Sub

    Sub ShowMaterialDept(ByVal groupId As Integer)
        Dim _list As DataTable = GetMaterialDept(groupId)
        If _list.Rows.Count > 0 Then
            ddlmaterialdept.DataTextField = "materialdeptname"
            ddlmaterialdept.DataValueField = "materialdeptid"
            ddlmaterialdept.DataSource = _list
            ddlmaterialdept.DataBind()
        Else
            ' Clearing removes the previous group's departments before the placeholder is added.
            ddlmaterialdept.Items.Clear()
            ddlmaterialdept.Items.Insert(0, "-- เลือกหมวดวัตถุดิบ --")
            ddlmaterialdept.Items(0).Value = 0
        End If
    End Sub
    Sub ShowMaterials(ByVal deptId As Integer)
        Dim _list As DataTable = GetMaterials(deptId)
        If _list.Rows.Count > 0 Then
            ddlMaterial.DataTextField = "materialname"
            ddlMaterial.DataValueField = "materialid"
            ddlMaterial.DataSource = _list
            ddlMaterial.DataBind()
        Else
            ' Value 0 here makes ShowUnitName query material 0, which normally yields the unit
            ' placeholder too.
            ddlMaterial.Items.Clear()
            ddlMaterial.Items.Insert(0, "-- เลือกวัตถุดิบ --")
            ddlMaterial.Items(0).Value = 0
        End If
    End Sub

    Sub ShowUnitName(ByVal materialId As Integer)
        Dim _list As DataTable = GetUnitName(materialId)
        If _list.Rows.Count > 0 Then
            ' Units come through GetUnitName's join chain, so a material with no active unit ratio
            ' gets only the placeholder.
            ddlUnitName.DataTextField = "unitlargename"
            ddlUnitName.DataValueField = "unitlargeid"
            ddlUnitName.DataSource = _list
            ddlUnitName.DataBind()
        Else
            ddlUnitName.Items.Clear()
            ddlUnitName.Items.Insert(0, "-- เลือกหน่วยวัตถุดิบ --")
            ddlUnitName.Items(0).Value = 0
        End If
    End Sub

    Function GetMaterialGroup() As DataTable
        Dim qr As String = "SELECT materialgroupid,materialgroupname FROM materialgroup WHERE deleted=0"
        Return objDB.List(qr, objCnn)
    End Function

    Function GetMaterialDept(ByVal groupId As Integer) As DataTable
        Dim qr As String = "SELECT materialdeptid,materialdeptname FROM materialdept WHERE deleted=0"
        ' With groupId 0, every undeleted department is returned.
        If groupId > 0 Then : qr &= " AND materialgroupid=" & groupId : End If
        Return objDB.List(qr, objCnn)
    End Function

    Function GetMaterials(ByVal deptId As Integer) As DataTable
        Dim qr As String = ""
        ' Add mode: the LEFT JOIN keeps every material, and IS NULL keeps only those without a
        ' MaterialYieldSetting row. For example, with materials 1, 2 and 3 and a setting for 2,
        ' only 1 and 3 are offered. Edit mode lists every undeleted material.
        If op = 0 Then
            ' The display text joins code and name, e.g. code M01 and name Flour give "M01 :
            ' Flour".
            qr = "SELECT m.materialid,CONCAT(m.materialcode,' : ', m.materialname)AS  materialname " & _
                    " FROM materials m LEFT JOIN MaterialYieldSetting mm ON m.MaterialID=mm.MaterialID" & _
                    " WHERE m.deleted=0 AND mm.MaterialID IS NULL"
            If deptId > 0 Then : qr &= " AND  m.materialdeptid=" & deptId : End If
        Else
            qr = "SELECT m.materialid,CONCAT(m.materialcode,' : ', m.materialname)AS  materialname " & _
                    " FROM materials m  WHERE m.deleted=0"
            If deptId > 0 Then : qr &= " AND  m.materialdeptid=" & deptId : End If

        End If
        ' Appended after either branch, so both lists are sorted by code, then name.
        qr &= " ORDER BY m.materialcode,m.materialname"
        Return objDB.List(qr, objCnn)
    End Function

    Function GetUnitName(ByVal materialId As Integer) As DataTable
        ' Walks from the material's small unit through unitratio to every large unit with an
        ' undeleted ratio to it.
        Dim qr As String = "SELECT ul.unitlargeid,ul.unitlargename " & _
                        " FROM materials m" & _
                        " INNER JOIN unitsmall um " & _
                        " ON m.unitsmallid=um.unitsmallid" & _
                        " INNER JOIN unitratio ur" & _
                        " ON um.unitsmallid=ur.unitsmallid" & _
                        " INNER JOIN unitlarge ul" & _
                        " ON ur.unitlargeid=ul.unitlargeid" & _
                              " WHERE ur.deleted = 0 And m.materialid = " & materialId

        Return objDB.List(qr, objCnn)
    End Function

    Function CreateMaterialYield(ByVal materialId As Integer, ByVal receiveQty As Decimal, _
                                 ByVal yieldQty As Decimal, ByVal unitId As Integer) As Boolean
        Dim qr As String = "INSERT INTO MaterialYieldSetting(MaterialID,ReceiveLargeAmount,YieldLargeAmount,MaterialUnitLargeID)VALUES(" & _
            materialId & "," & receiveQty & "," & yieldQty & "," & unitId & ")"
        ' Any exception from sqlExecute becomes False, which the Save handler turns into a
        ' message.
        Try : objDB.sqlExecute(qr, objCnn) : Return True
        Catch ex As Exception : Return False : End Try
    End Function

    Function EditMaterialYield(ByVal materialId As Integer, ByVal receiveQty As Decimal, _
                                        ByVal yieldQty As Decimal, ByVal unitId As Integer) As Boolean
        ' Changes every setting row whose MaterialID matches.
        Dim qr As String = "UPDATE MaterialYieldSetting SET ReceiveLargeAmount=" & receiveQty & ",YieldLargeAmount=" & yieldQty & _
            ",MaterialUnitLargeID=" & unitId & " WHERE MaterialID=" & materialId
        Try : objDB.sqlExecute(qr, objCnn) : Return True
        Catch ex As Exception : Return False : End Try
    End Function

    Function GetListYield(ByVal materialId As Integer) As DataTable
        ' Inner joins return a row only when the material has a setting and its group, department
        ' and unit rows all exist.
        Dim qry As String = "SELECT g.MaterialGroupID,d.MaterialDeptID,m.MaterialID,m.MaterialCode,m.MaterialName, " & _
                "mm.ReceiveLargeAmount,mm.YieldLargeAmount, ul.unitlargename " & _
                " FROM materialgroup g INNER JOIN materialdept d" & _
                " ON g.MaterialGroupID=d.MaterialGroupID INNER JOIN materials m" & _
                " ON d.MaterialDeptID=m.MaterialDeptID INNER JOIN MaterialYieldSetting mm" & _
                " ON m.MaterialID=mm.MaterialID  INNER JOIN unitlarge ul ON mm.MaterialUnitLargeID=ul.UnitLargeID" & _
                " WHERE m.MaterialID=" & materialId
        Return objDB.List(qry, objCnn)
    End Function

    Private Sub ddlmaterialgroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlmaterialgroup.SelectedIndexChanged
        ' Refilling all three lower lists keeps department, material and unit consistent with the
        ' new group, each reading the selection of the list just rebuilt.
        ShowMaterialDept(CInt(ddlmaterialgroup.SelectedValue))
        ShowMaterials(CInt(ddlmaterialdept.SelectedValue))
        ShowUnitName(CInt(ddlMaterial.SelectedValue))
    End Sub

    Private Sub ddlmaterialdept_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlmaterialdept.SelectedIndexChanged
        ShowMaterials(CInt(ddlmaterialdept.SelectedValue))
        ShowUnitName(CInt(ddlMaterial.SelectedValue))
    End Sub

    Private Sub ddlMaterial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlMaterial.SelectedIndexChanged
        ShowUnitName(CInt(ddlMaterial.SelectedValue))
    End Sub


    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The yield box is checked before the receive box, so with both invalid only the yield
            ' message shows until it is corrected.
            Dim receiveQty, yieldQty As Decimal

            If IsNumeric(txtYieldQty.Text) Then
                lbYieldValidate.Text = ""
                yieldQty = CDec(txtYieldQty.Text)
            Else : lbYieldValidate.Text = "ตรวจสอบค่าจำนวน Yield อีกครั้ง" : Exit Sub
            End If

            If IsNumeric(txtReceiveQty.Text) Then
                lbReceiveValidate.Text = ""
                receiveQty = CDec(txtReceiveQty.Text)
            Else : lbReceiveValidate.Text = "ตรวจสอบค่าจำนวนรับอีกครั้ง" : Exit Sub
            End If

            ' A placeholder (value 0) means there is no material or no unit to save.
            If CInt(ddlMaterial.SelectedValue) = 0 OrElse CInt(ddlUnitName.SelectedValue) = 0 Then lbSaveResult.Text = "Choose a material and a unit." : Exit Sub
            ' On failure the page stays with a message; on success it goes back to the yield list.
            If Not CreateMaterialYield(CInt(ddlMaterial.SelectedValue), receiveQty, yieldQty, CInt(ddlUnitName.SelectedValue)) Then lbSaveResult.Text = "The setting could not be saved." : Exit Sub
            Response.Redirect("../Preferences/ListYield.aspx")
        Catch ex As Exception

        End Try

    End Sub


    Private Sub AddYield_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Runs after every event handler, so all queries of the request finish before the shared
        ' connection is closed.
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Applies the same numeric checks as Save, then updates the row of the locked material.
    ''' </summary>
    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            Dim receiveQty, yieldQty As Decimal

            If IsNumeric(txtYieldQty.Text) Then
                lbYieldValidate.Text = ""
                yieldQty = CDec(txtYieldQty.Text)
            Else : lbYieldValidate.Text = "ตรวจสอบค่าจำนวน Yield อีกครั้ง" : Exit Sub
            End If

            If IsNumeric(txtReceiveQty.Text) Then
                lbReceiveValidate.Text = ""
                receiveQty = CDec(txtReceiveQty.Text)
            Else : lbReceiveValidate.Text = "ตรวจสอบค่าจำนวนรับอีกครั้ง" : Exit Sub
            End If

            ' As in Save, a failed update leaves the user on the page with a message.
            If Not EditMaterialYield(CInt(ddlMaterial.SelectedValue), receiveQty, yieldQty, CInt(ddlUnitName.SelectedValue)) Then lbSaveResult.Text = "The setting could not be saved." : Exit Sub
            Response.Redirect("../Preferences/ListYield.aspx")
        Catch ex As Exception

        End Try
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Returns to the list without validating or saving anything.
        Response.Redirect("../Preferences/ListYield.aspx")
    End Sub
End Class
