''' <summary>
''' Field checks before a request is generated.
''' </summary>
Module Checks
    ''' <summary>True when every field of the request is filled: the activation ID, organization, sales
    ''' contact name and e-mail, a project segment and at least one project type.</summary>
    Public Function CustomerData(ByVal Form As Form) As Boolean
        With DirectCast(Form, frmBase)
            Return .txtActId.Text.Trim <> "" AndAlso .txtEndUserOrg.Text.Trim <> "" AndAlso .txtSalesContactName.Text.Trim <> "" AndAlso
                .txtSalesContactEmail.Text.Trim <> "" AndAlso .cbxProjectSegment.SelectedIndex >= 0 AndAlso .chkType.CheckedItems.Count > 0
        End With
    End Function
End Module
