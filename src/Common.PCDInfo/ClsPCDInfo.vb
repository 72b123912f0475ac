Imports System.IO

''' <summary>
''' Version information of one executable of the measuring program and the folder in which that
''' version keeps its user files. An empty, blank or missing path gives an unsupported version
''' without throwing, because one is built for every list entry, new and empty ones included.
''' </summary>
''' <remarks>
''' Rule for IsSupportedVersion: the file's version information names a company, a product and
''' a file version. Those three make up the user files folder
''' (local application data\company\product\major.minor), so a file lacking any of them has no
''' folder to prepare, and a launch could not set it up.
''' </remarks>
Public Class ClsPCDInfo

    Public Sub New(pathToExecutable As String)
        If String.IsNullOrWhiteSpace(pathToExecutable) OrElse Not File.Exists(pathToExecutable) Then Return
        PcdFileVersionInfo = FileVersionInfo.GetVersionInfo(pathToExecutable)
        If IsSupportedVersion Then
            PcdUserFilesFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                                              PcdFileVersionInfo.CompanyName, PcdFileVersionInfo.ProductName,
                                              $"{PcdFileVersionInfo.FileMajorPart}.{PcdFileVersionInfo.FileMinorPart}")
        End If
    End Sub

    ''' <summary>
    ''' Nothing when the file does not exist.
    ''' </summary>
    Public ReadOnly Property PcdFileVersionInfo As FileVersionInfo

    ''' <summary>
    ''' Empty when the version is not supported.
    ''' </summary>
    Public ReadOnly Property PcdUserFilesFolder As String = String.Empty

    Public ReadOnly Property IsSupportedVersion As Boolean
        Get
            Return PcdFileVersionInfo IsNot Nothing AndAlso
                Not String.IsNullOrWhiteSpace(PcdFileVersionInfo.CompanyName) AndAlso
                Not String.IsNullOrWhiteSpace(PcdFileVersionInfo.ProductName) AndAlso
                Not String.IsNullOrWhiteSpace(PcdFileVersionInfo.FileVersion)
        End Get
    End Property

End Class
