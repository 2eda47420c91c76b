''' <summary>
''' SlideMerger's fixed texts: its INI file, log texts, licence placeholders, path prefixes, file
''' types, progress and error messages, and the names in its JSON reply.
''' </summary>
Friend NotInheritable Class StringTable
    Private Sub New()
    End Sub

    ' The INI file: an environment variable may name it, else config\SlideMerger.ini in the
    ' folder above the program's folder.
    Friend Const ConfigVariable As String = "SLIDE_MERGER_INI"
    Friend Const ConfigFolder As String = "config"
    Friend Const ConfigFileName As String = "SlideMerger.ini"
    Friend Const LogSection As String = "Log"
    Friend Const LogFileKey As String = "File"
    Friend Const LogLevelSection As String = "Log"
    Friend Const LogLevelKey As String = "Level"
    Friend Const ArchiveSection As String = "Log"
    Friend Const MaxArchivesKey As String = "MaxArchives"

    Friend Const LogLayout As String = "${longdate} ${level:uppercase=true} ${logger} ${message} ${exception:format=tostring}"
    Friend Const LoggerName As String = "SlideMerger"
    Friend Const LevelDebug As String = "DEBUG"
    Friend Const LevelInfo As String = "INFO"
    Friend Const LevelWarn As String = "WARN"
    Friend Const LevelWarning As String = "WARNING"
    Friend Const LevelError As String = "ERROR"
    Friend Const LevelFatal As String = "FATAL"

    ' The licence key and IV are placeholders: no licence is decrypted with them.
    Friend Const LicenseKey As String = "<AES_KEY_BASE64>"
    Friend Const LicenseIv As String = "<AES_IV_BASE64>"
    Friend Const ReservedText1 As String = ""
    Friend Const ReservedText2 As String = ""

    ' A network path \\server\share loses its first character and becomes \\?\UNC\server\share.
    Friend Const UncPrefix As String = "\\"
    Friend Const LongUncPrefix As String = "\\?\UNC"
    Friend Const LongPathPrefix As String = "\\?\"

    Friend Const PptxSuffix As String = ".pptx"
    Friend Const ProgressFileName As String = "progress.txt"

    ' Open XML branch: {0} slide number, {1} file name; the debug line and the master error log
    ' start with {0} the slide id.
    Friend Const PptxNameEllipsis As String = "..."
    Friend Const PptxProgressFormat As String = "Merging slide {0} of {1}"
    Friend Const PptxDebugFormat As String = "Merging slide id {0}, number {1}, of {2}"
    Friend Const PptxMasterErrorFormat As String = "Cannot put slide id {0} of {1} on the template master"
    Friend Const PptxMasterErrorMessage As String = "Slide {0} of {1} keeps its own master"
    Friend Const PptxSlideErrorFormat As String = "Cannot merge slide {0} of {1}"
    Friend Const PptxSlideErrorMessage As String = "Slide {0} of {1} could not be merged"
    Friend Const PptxSavingMessage As String = "Saving the merged presentation"
    Friend Const PptxPdfType As String = "pdf"
    Friend Const PptxPdfExtension As String = ".pdf"
    Friend Const PptxFileExtension As String = ".pptx"
    Friend Const PptxSaveErrorLog As String = "Cannot save the merged presentation"
    Friend Const PptxSaveErrorMessage As String = "The merged presentation could not be saved"

    ' Old-format branch: {0} slide position, {1} file name; the debug line and the slide error
    ' log take {0} the slide id, {1} its position, {2} the file name.
    Friend Const PptNameEllipsis As String = "..."
    Friend Const PptProgressFormat As String = "Merging slide {0} of {1}"
    Friend Const PptDebugFormat As String = "Merging slide id {0}, position {1}, of {2}"
    Friend Const PptSlideErrorFormat As String = "Cannot merge slide id {0}, position {1}, of {2}"
    Friend Const PptSlideErrorMessage As String = "Slide {0} of {1} could not be merged"
    Friend Const PptSavingMessage As String = "Saving the merged presentation"
    Friend Const PptPdfType As String = "pdf"
    Friend Const PptPdfExtension As String = ".pdf"
    Friend Const PptFileExtension As String = ".ppt"
    Friend Const PptSaveErrorLog As String = "Cannot save the merged presentation"
    Friend Const PptSaveErrorMessage As String = "The merged presentation could not be saved"

    ' The JSON reply: {"file": ..., "errors": [...]}.
    Friend Const ResultFileProperty As String = "file"
    Friend Const ErrorsProperty As String = "errors"
End Class
