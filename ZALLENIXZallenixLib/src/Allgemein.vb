Imports System.IO
Imports System.Reflection

''' <summary>
''' Folders of the program: its own folder and its data folders for the current user and for all
''' users (&lt;special folder&gt;\&lt;company&gt;\&lt;product&gt;). The data folders are created when missing.
''' </summary>
Public Class Allgemein

    Public Shared Function AppPath() As String
        ' Trailing separators are removed so callers can append a separator and a file name.
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
    End Function

    Public Shared Function AppDataPathCurrentUser() As String
        Return DataPath(Environment.SpecialFolder.ApplicationData)
    End Function

    Public Shared Function AppDataPathAllUsers() As String
        Return DataPath(Environment.SpecialFolder.CommonApplicationData)
    End Function

    Private Shared Function DataPath(ByVal folder As Environment.SpecialFolder) As String
        ' GetEntryAssembly returns Nothing when the process was not started from a managed
        ' executable, so the attributes are then read from this library.
        Dim asm As Assembly = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
        Dim company As AssemblyCompanyAttribute = CType(Attribute.GetCustomAttribute(asm, GetType(AssemblyCompanyAttribute)), AssemblyCompanyAttribute)
        Dim product As AssemblyProductAttribute = CType(Attribute.GetCustomAttribute(asm, GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
        ' SpecialFolderOption.Create also creates the special folder itself when it is missing.
        Dim dir As String = Environment.GetFolderPath(folder, Environment.SpecialFolderOption.Create)
        ' With no company or an empty one, that level is left out; with no product, the assembly's
        ' simple name is used, e.g. company "" and assembly "App" give <special folder>\App.
        If company IsNot Nothing AndAlso company.Company <> "" Then dir = Path.Combine(dir, company.Company)
        dir = Path.Combine(dir, If(product IsNot Nothing AndAlso product.Product <> "", product.Product, asm.GetName().Name))
        ' CreateDirectory does nothing when the folder exists, so repeated calls return the same
        ' folder.
        Directory.CreateDirectory(dir)
        Return dir
    End Function

End Class
