' A test form that drives one CRM object through buttons. Each button calls one CRM operation,
' using Open and Save dialogs to pick the input or output file, and shows the returned text in a
' message box. The ID box is shared between buttons: Query Single writes its result there, and
' Update, Attach and Retrieve read it back with any "OK:" prefix removed.
Imports System.IO

Public Class TestForm

    ''' <summary>
    ''' Typed as CRM but set to an SFDC object on Load, so every handler depends on Load having run
    ''' first.
    ''' </summary>
    Dim MCRM As CRM

    Private Sub TestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MCRM = New SFDC
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        ' Credentials are joined with "|" after each part, so user "a", password "b" and token "c"
        ' give "a|b|c|".
        Dim cresponse As String = MCRM.Login(txtUser.Text + "|" + txtPass.Text + "|" + txtToken.Text + "|")
        MsgBox(cresponse, MsgBoxStyle.OkCancel, "CRM Response")
    End Sub

    Private Sub btnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click
        ' Cancelling the dialog exits before any CRM call is made.
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        MsgBox(MCRM.ListEntities(Save.FileName))
    End Sub

    Private Sub btnDescribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDescribe.Click
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        MsgBox(MCRM.DescribeEntity(txtEntityName.Text, Save.FileName))
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        MsgBox(MCRM.Create(txtEntityName.Text, Open.FileName))
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' An ID like "OK:123" left by Query Single is sent as "123".
        MsgBox(MCRM.Update(txtEntityName.Text, Replace(txtEntityID.Text, "OK:", ""), Open.FileName))
    End Sub

    Private Sub btnQuerySingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuerySingle.Click
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The result, including any "OK:" prefix, becomes the ID used by Update, Attach and
        ' Retrieve; an empty string and False are passed with the chosen input file.
        txtEntityID.Text = MCRM.QuerySingle(txtEntityName.Text, "", False, Open.FileName)
    End Sub

    Private Sub btnQueryMultiple_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQueryMultiple.Click
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' A blank file name is rejected even after the dialog returns OK.
        If (Open.FileName.Length = 0) Then
            Exit Sub
        End If
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        If (Save.FileName.Length = 0) Then
            Exit Sub
        End If

        ' The field list and the value 25 are fixed here; the first file is input and the second
        ' receives the results.
        MsgBox(MCRM.QueryMultiple(txtEntityName.Text, "firstname,lastname,emailaddress1", False, 25, Open.FileName, Save.FileName))

    End Sub

    Private Sub btnAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttach.Click
        If Open.ShowDialog() <> DialogResult.OK Then Exit Sub
        If (Open.FileName.Length = 0) Then
            Exit Sub
        End If
        ' Only the name part is sent, e.g. "C:\docs\a.pdf" gives "a.pdf", and any "OK:" from Query
        ' Single is removed from the ID.
        MsgBox(MCRM.Attach(txtEntityName.Text, Replace(txtEntityID.Text, "OK:", ""), Path.GetFileName(Open.FileName), Open.FileName))
    End Sub

    Private Sub btnRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetrieve.Click
        If Save.ShowDialog() <> DialogResult.OK Then Exit Sub
        If (Save.FileName.Length = 0) Then
            Exit Sub
        End If
        ' The record's result is written to the chosen save file.
        MsgBox(MCRM.Retrieve(txtEntityName.Text, Replace(txtEntityID.Text, "OK:", ""), Save.FileName))
    End Sub

    Private Sub txtUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUser.TextChanged

    End Sub

    Private Sub txtPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPass.TextChanged

    End Sub
End Class
