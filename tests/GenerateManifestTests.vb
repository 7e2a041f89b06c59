Imports System.IO
Imports System.Reflection

Public Class GenerateManifestTests

    <Fact>
    Public Sub GenerateManifestListsReleaseFilesAndLeavesOutTheRest()
        ' Only Personify.exe comes from the build; the files written next to it are one case each
        ' for the manifest.
        Dim Release As String = CopyFromBuild(NewFolder(), "Personify.exe")
        Dim Library As String = GetType(Assert).Assembly.Location
        ' Library.dll is a real managed assembly whose version can be read; Native.dll has a .dll
        ' name but is not an assembly.
        File.Copy(Library, Path.Combine(Release, "Library.dll"))
        File.WriteAllText(Path.Combine(Release, "Native.dll"), "not an assembly")
        File.WriteAllText(Path.Combine(Release, "Data.xml"), "<data/>")
        File.WriteAllText(Path.Combine(Release, "Library.dll.config"), "<configuration/>")
        File.WriteAllBytes(Path.Combine(Release, "Logo.jpg"), {1, 2, 3})
        File.WriteAllBytes(Path.Combine(Release, "Library.pdb"), {1, 2, 3})

        ' The release folder serves as both the program folder and the working directory, and
        ' Personify.Manifest.xml is written there.
        RunPersonify(Release, Release, "/generatemanifest")

        Dim Manifest As New DataSet
        Manifest.ReadXml(Path.Combine(Release, "Personify.Manifest.xml"))
        Dim Versions = Manifest.Tables(0).Rows.Cast(Of DataRow).ToDictionary(Function(Row) CStr(Row("FileName")), Function(Row) CStr(Row("FileVersion")))
        ' Personify.exe, the .pdb, the .config and the manifest itself are left out, while
        ' Library.dll.xml is listed even though the test never wrote it; the run creates it.
        ' Sorting ordinally makes the check independent of row order.
        Assert.Equal({"Data.xml", "Library.dll", "Library.dll.xml", "Logo.jpg", "Native.dll"}, Versions.Keys.OrderBy(Function(Name) Name, StringComparer.Ordinal))
        Assert.Equal(AssemblyName.GetAssemblyName(Library).Version.ToString, Versions("Library.dll"))
        ' Files that are not assemblies get an empty version.
        Assert.Equal("", Versions("Library.dll.xml"))
        Assert.Equal("", Versions("Native.dll"))
        Assert.True(File.Exists(Path.Combine(Release, "Library.dll.xml")))
        For Each Row As DataRow In Manifest.Tables(0).Rows
            ' FileDate is the local last write time to the second, e.g. 2021-06-01T12:00:00.
            Assert.Equal(File.GetLastWriteTime(Path.Combine(Release, CStr(Row("FileName")))).ToString("yyyy-MM-ddTHH:mm:ss"), CStr(Row("FileDate")))
        Next
    End Sub

End Class
