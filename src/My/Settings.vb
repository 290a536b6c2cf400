Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono's settings provider would write the stale text of a StringCollection changed in
        ' place; assigned again, the history is serialized anew.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            Me.Keyword = Me.Keyword
        End Sub
    End Class
End Namespace
