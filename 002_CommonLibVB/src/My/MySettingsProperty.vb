Namespace My

    ' My.Settings: the module that MySettings.Designer.vb expects beside it with MyType WindowsForms.
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.CommonLibVB.My.MySettings
            Get
                Return Global.CommonLibVB.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
