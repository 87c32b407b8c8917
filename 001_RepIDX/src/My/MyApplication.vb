Namespace My

    ''' <summary>
    ''' RepIDX.exe &lt;equipment number&gt; [idclass]: receives the clock's records into the exe's folder.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(ApplicationServices.AuthenticationMode.Windows)
            ShutdownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            _appPath = Info.DirectoryPath & "\"
            _numeroEquipamento = CInt(CommandLineArgs(0))
            EhModeloRepiDClass = CommandLineArgs.Any(Function(x) x.ToLower() = "idclass")
            MainForm = Global.RepIDX.frmRECEBER
        End Sub

    End Class

End Namespace
