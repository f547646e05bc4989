Module modCopyUsingWindows
    Private msModuleName As String = "modCopyUsingWindows"

    Private moCopyThread As System.Threading.Thread = Nothing

    ''' <summary>
    ''' Copies through the shell on a worker thread. Returns True only when SHFileOperation reports
    ''' 0.
    ''' </summary>
    Public Function CopyMyFileUsingWindows(ByVal sSource As String, ByVal sTarget As String) As Boolean
        Dim bRetVal As Boolean = False
        Try

            ' moFileOperation and mCopyResult are module-level and shared with the worker thread,
            ' so calls must not overlap.
            moFileOperation = New SHFILEOPSTRUCT
            ' The handle is read here on the calling thread, before the worker starts. Any shell
            ' dialog is owned by the main form.
            moFileOperation.hwnd = frmMain.Handle
            moFileOperation.wFunc = FO_Func.FO_COPY
            ' The shell reads these fields as null-separated lists that end with an empty entry,
            ' so a single path needs the extra trailing null.
            moFileOperation.pFrom = sSource & vbNullChar & vbNullChar
            moFileOperation.pTo = sTarget & vbNullChar & vbNullChar
            ' The two enums share one field because their values are distinct bits: &H1 Or &H10 Or
            ' &H200 Or &H400 = &H611 (1553), which fits the Short field. With these flags an
            ' existing target is overwritten, missing folders are created, and no error dialog
            ' appears, so failures show only in the result.
            moFileOperation.fFlags = CopyFlags_enum.MultipleDestinationFiles_f Or CopyFlags_enum.NoConfirmation_f Or NameMappings_Enum.NoConfirmMakeDir_nm Or NameMappings_Enum.NoErrorUI_nm

            moCopyThread = New Threading.Thread(AddressOf ExecuteMyCopyCommand)
            moCopyThread.Start()
            ' Messages are pumped while waiting so the form stays responsive. The loop spins until
            ' the thread ends.
            While moCopyThread.IsAlive
                My.Application.DoEvents()
            End While
            ' The copy result also becomes the process exit code.
            Environment.ExitCode = mCopyResult

            ' Any nonzero result counts as failure, including values not named in
            ' CopyExitCode_Enum.
            If Environment.ExitCode = CopyExitCode_Enum.Worked_e Then
                bRetVal = True
            End If

        Catch excep As Exception
            WriteToErrorLog(msModuleName, "CopyMyFileUsingWindows", excep.Message, Erl)
            bRetVal = False
        End Try

        Return bRetVal
    End Function

    ' ********************************************************************** 
    ' This is a structure used to pass on the parameters 
    '   in order to copy a file using Windows. 
    ' 
    ' ********************************************************************** 
    Public Structure SHFILEOPSTRUCT
        ''' <summary>
        ''' The field order must match the native SHFILEOPSTRUCT, because the structure is passed by
        ''' reference to SHFileOperationA.
        ''' </summary>
        Public hwnd As Integer
        Public wFunc As Integer
        Public pFrom As String
        Public pTo As String
        Public fFlags As Short
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As Integer
        Public lpszProgressTitle As String
    End Structure

    ' ********************************************************************** 
    ' The file operations an SHFILEOPSTRUCT structure can perform. 
    ' 
    ' ********************************************************************** 
    Private Enum FO_Func As Short
        FO_COPY = &H2 'Copy one or more files to a new location. 
        FO_DELETE = &H3  'Delete one or more files. 
        FO_MOVE = &H1  'Move one or more files to a new location. 
        FO_RENAME = &H4  'Rename one or more files. 
        FOF_ALLOWUNDO = &H40 'Preserve undo information, if possible. 
        FOF_NOCONFIRMATION = &H10 'Perform the operation on all files without asking. 
    End Enum

    Public Enum CopyFlags_enum
        MultipleDestinationFiles_f = &H1 ' Recipient of a file copy is assumed to be a directory, and a single source file is to be copied to the new directory under the same file name. This flag applies only to copy and move operations, and only if the fMultiDestFiles member is TRUE.
        ConfirmMouse_f = &H2 ' (Windows NT 3.51 and later) Not currently implemented.
        Silent_f = &H4 ' (Windows 2000 and later) Do not display a progress dialog box.
        RenameCollision_f = &H8 '(Windows 2000 and later) Give the file being operated on a new name in a move, copy, or rename operation if a file with the target name already exists at the destination.
        NoConfirmation_f = &H10 ' Respond with "yes to all" for any dialog box that is displayed.
        ShowMappingHandle_f = &H20 '(Windows 2000 and later) The lpMappingHandles member of the SHFILEOPSTRUCT structure receives a handle to the name mapping object containing the old and new names of the renamed files. This handle is not accessible to programs.
        NoRecurseParse_f = &H8000 '(Windows 2000 and later) Do not allow the operating system to infer the names of all files from the wildcard filename given for the lpszFileName member of the SHFILEOPSTRUCT structure. This flag prevents the operating system from interpreting filenames containing one or more instances of the asterisk (*) or question mark (?) wildcard characters in any portion of the path.
    End Enum

    ' ********************************************************************** 
    ' This is used for the name mapping flag. 
    ' 
    ' ********************************************************************** 
    Public Enum NameMappings_Enum
        AllowUndo_nm = &H40 ' Preserve undo information, if possible.
        FilesOnly_nm = &H80 ' Perform the operation on files only if a wildcard file name (*.*) is specified.
        SimpleProgress_nm = &H100 'Display a progress dialog box but do not show the file names. The lpszProgressTitle member of the SHFILEOPSTRUCT structure is displayed in the title bar of the progress dialog box.
        NoConfirmMakeDir_nm = &H200 ' Do not confirm the creation of a new folder if the operation requires one to be created.
        NoErrorUI_nm = &H400 '(Windows 2000 and later) Do not display a user interface if an error occurs.
        NoRecursion_nm = &H1000 '(Windows 2000 and later) Do not copy the contents of any subfolders. This flag only has meaning if wFunc specifies a copy or move operation and the pFrom member specifies a wildcard file name.
        NoCopySecurityAttributes_nm = &H800 '(Windows 2000 and later) Do not copy security attributes of the file or folder. By default, both the security attributes are copied along with the file or folder.
        NoConnectedElements_nm = &H2000 ' (Windows 2000 and later) Indicates that all connected items should not be moved with a folder. This flag only has meaning for a move operation.
        ShowNukeWarking_nm = &H4000 ' (Windows 2000 and later) Display a warning message before moving a file or folder to the Recycle Bin. The message indicates it is a system or application file and asks whether the item should be deleted.
    End Enum

    ' ********************************************************************** 
    ' To run a file copy. 
    ' 
    ' ********************************************************************** 
    Private Declare Ansi Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    ' ********************************************************************** 
    ' This enum represents the return values for the SHFileOperation 
    '   function from the shell32.dll. This was found online at 
    '   pinvoke.net. 
    ' 
    ' ********************************************************************** 
    Public Enum CopyExitCode_Enum
        ''' <summary>
        ''' Only these results have names. Any other value passes through as a raw number.
        ''' </summary>
        Worked_e = 0
        NotEnoughSpace = 124
        Failed_e = 200
    End Enum

    ''' <summary>
    ''' The caller reads mCopyResult only after IsAlive turns False, so the worker's write comes
    ''' before the read.
    ''' </summary>
    Private moFileOperation As SHFILEOPSTRUCT
    Private mCopyResult As CopyExitCode_Enum

    ''' <summary>
    ''' Runs on the worker thread and leaves its result in mCopyResult.
    ''' </summary>
    Private Sub ExecuteMyCopyCommand()
        Try
            mCopyResult = SHFileOperation(moFileOperation)
        Catch excp As Exception

        End Try
    End Sub
End Module
