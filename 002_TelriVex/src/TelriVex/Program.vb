Namespace TelriVex
Friend Class Program
    Private Sub New()
    End Sub
    Private Shared myControlForm As TelriVexForm = Nothing


    ''' <summary>
    ''' The main entry point for the application
    ''' </summary>
    <STAThread()> _
    Friend Shared Sub Main()

        ' Both handlers are attached before any form exists, so an error while the main form is
        ' still being built is still caught and reported.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf MyUnhandledExceptionHandler
        AddHandler Application.ThreadException, AddressOf Application_ThreadException

        ' Enable Visual Style Rendering
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)


        Using mySingleProgramInstance As New SpecialServices.SingleProgramInstance("x5k6yz")          ' GUID to test should be unique for our App 
            ' See if it is already runnnig
            If mySingleProgramInstance.IsSingleInstance Then
                ' Only create it if it is not already running
                myControlForm = New TelriVexForm()
                Application.Run(myControlForm)
            Else
                ' Raise other instance
                mySingleProgramInstance.RaiseOtherProcess()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Handles exceptions that are not handled anywhere else in the application domain
    ''' </summary>
    Private Shared Sub MyUnhandledExceptionHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)


        Try
            Dim e As Exception = CType(args.ExceptionObject, Exception)
            ' myControlForm is Nothing until the main form is created, and always in a second
            ' instance, so the message box is the fallback.
            If Not myControlForm Is Nothing Then
                myControlForm.myErrorStatusForm.AddItem(ELVIMEX_FactoryDotNET.ElvimexLog4netAppender.LogType.Exception, ELVIMEX_FactoryDotNET.ElvimexLog4netAppender.ErrorCodes.AbnormalApplicationTermination, "", Date.Now, e.ToString)
            Else
                MessageBox.Show(e.ToString(), System.Windows.Forms.Application.ProductName & " Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End If

        Finally
            ' If the runtime is not already ending the process, it is ended here with exit code 1,
            ' so no unhandled exception leaves the application running.
            If Not args.IsTerminating() Then
                Environment.Exit(1)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Handles exceptions that happen in the main form's thread. This is necessary because in some weird cases the unhandled exception handler does not trigger
    ''' </summary>
    Private Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Unlike the domain handler, this one does not end the process; the message loop keeps
        ' running after the error is recorded.
        Dim ex As Exception = e.Exception
        If Not myControlForm Is Nothing Then
            myControlForm.myErrorStatusForm.AddItem(ELVIMEX_FactoryDotNET.ElvimexLog4netAppender.LogType.Exception, ELVIMEX_FactoryDotNET.ElvimexLog4netAppender.ErrorCodes.AbnormalApplicationTermination, "", Date.Now, ex.ToString)
        Else
            MessageBox.Show(ex.ToString(), System.Windows.Forms.Application.ProductName & " Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If

    End Sub


End Class

End Namespace
