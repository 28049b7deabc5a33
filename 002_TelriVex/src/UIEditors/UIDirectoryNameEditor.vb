Namespace UIEditors

    ''' <summary>
    ''' Folder browser for a path property; the framework's folder name editor does the job.
    ''' </summary>
    Public Class UIDirectoryNameEditor
        Inherits System.Windows.Forms.Design.FolderNameEditor
    End Class

End Namespace
