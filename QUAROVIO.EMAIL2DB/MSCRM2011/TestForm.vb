''' <summary>
''' Test window that runs each CRM wrapper operation from a button. The Load handler creates the
''' wrapper, and every handler then calls it. Most handlers take a file path from the shared Open or
''' Save dialog, pass it with the entity name text box, and show the returned string. The
''' QuerySingle result is written to the entity id box, which Update, Attach and Retrieve read back
''' later.
''' </summary>
Public Class TestForm
    ''' <summary>
    ''' Assigned only in the Load handler; each button handler uses it without a null check.
    ''' </summary>
    Private MCRM As CRM

    Private Sub TestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        MCRM = New MSCRM2011()

    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim strRes As String
        ' Packs the credentials into one pipe-delimited string in the order URL, organization, an
        ' empty field, user, password; e.g. "u|o||me|pw".
        strRes = MCRM.Login(txtURL.Text & "|" & txtOrg.Text & "||" & txtUser.Text & "|" & txtPass.Text)
        MsgBox(strRes, MsgBoxStyle.OkCancel, "CRM Response")

    End Sub

    Private Sub btnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click
        Dim strPath As String
        ' Cancelling the dialog exits before any CRM call is made.
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Save.FileName

        MsgBox(MCRM.ListEntities(strPath))

    End Sub

    Private Sub btnDescribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDescribe.Click
        Dim strPath As String
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Save.FileName

        MsgBox(MCRM.DescribeEntity(txtEntityName.Text, strPath))

    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim strPath As String
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Open.FileName

        MsgBox(MCRM.Create(txtEntityName.Text, strPath))

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim strPath As String
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Open.FileName

        ' Removes the "OK:" marker from the id box, so text left there by QuerySingle is passed as
        ' a bare id.
        MsgBox(MCRM.Update(txtEntityName.Text, Replace(txtEntityID.Text, "OK:", ""), strPath))

    End Sub

    Private Sub btnQuerySingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuerySingle.Click
        Dim strPath As String
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Open.FileName

        ' Builds the key attribute name from the entity name plus "id", e.g. "contact" gives
        ' "contactid". The result goes into the id box for later Update, Attach and Retrieve
        ' calls.
        txtEntityID.Text = MCRM.QuerySingle(txtEntityName.Text, txtEntityName.Text & "id", False, strPath)

    End Sub

    Private Sub btnQueryMultiple_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQueryMultiple.Click
        Dim strPath As String
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Open.FileName
        If strPath.Length = 0 Then
            Exit Sub
        End If

        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        If Save.FileName.Length = 0 Then
            Exit Sub
        End If

        ' The column list and the number 25 are fixed here. The Open file is passed first and the
        ' Save file second.
        MsgBox(MCRM.QueryMultiple(txtEntityName.Text, "firstname,lastname,emailaddress1", False, 25, Open.FileName, Save.FileName))

    End Sub

    Private Sub btnAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttach.Click
        Dim strPath As String
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Open.FileName
        If strPath.Length = 0 Then
            Exit Sub
        End If

        ' Passes the file name without its folder alongside the full path.
        MsgBox(MCRM.Attach(txtEntityName.Text, Replace(txtEntityID.Text, "OK:", ""), System.IO.Path.GetFileName(strPath), strPath))

    End Sub

    Private Sub btnRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetrieve.Click
        Dim strPath As String
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        strPath = Save.FileName
        If strPath.Length = 0 Then
            Exit Sub
        End If

        ' Strips "OK:" from the id the same way Update does.
        MsgBox(MCRM.Retrieve(txtEntityName.Text, Replace(txtEntityID.Text, "OK:", ""), Save.FileName))

    End Sub
End Class
