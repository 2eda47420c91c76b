' Declares two methods that return file contents as bytes, both taking a path and thRoot.
Option Strict On

Public Interface IRootedFileReader

    Function ReadFileBytes(path As String, thRoot As String) As Byte()

    Function ReadRootedFileBytes(path As String, thRoot As String) As Byte()

End Interface
