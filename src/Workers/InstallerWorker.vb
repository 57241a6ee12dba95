' Declares the data contracts used by installation and updates: install settings, a keyed
' parameter bag, a package manifest with per-file info, and the in-memory result of decoding
' packages. DataMember Order values fix the serialized member order. Members without DataMember,
' such as FileManifest and FilePackage, are left out of data-contract serialization.
' JXInterOpParams stores key/value pairs in a list, and all of its lookups, additions and removals
' go through ItemGet. That makes key matching case-insensitive and keeps keys unique when entries
' are added through ItemAdd.
Imports App.Workers.Updates

Namespace Workers
Public Class InstallerWorker

  Private Sub UpdateUpdateService()
  End Sub

End Class
End Namespace

Namespace Workers.JX
    <Runtime.Serialization.DataContract()>
    Public Class JXInstallConfig

        Public Sub New()
        End Sub

        <Runtime.Serialization.DataMember(Order:=10)>
        Public Property JXVer As Integer

        <Runtime.Serialization.DataMember(Order:=20)>
        Public Property InstallPath As String

        <Runtime.Serialization.DataMember(Order:=30)>
        Public Property IsManager As Boolean

        <Runtime.Serialization.DataMember(Order:=40)>
        Public Property IsCisnik As Boolean

        <Runtime.Serialization.DataMember(Order:=50)>
        Public Property IsDesktopLink As Boolean

        ''' <summary>
        ''' Builds version-1 settings with all three flags on. The install path is a fixed folder
        ''' directly under the root of the drive that holds the running executable; for example, an
        ''' executable on D:\ gives a folder under D:\.
        ''' </summary>
        Friend Shared Function CreateDefault() As JXInstallConfig
            Dim ret = New JXInstallConfig
            ret.JXVer = 1
            ret.InstallPath = IO.Path.Combine(IO.Path.GetPathRoot(Paths.FileExecutingExePath), "Pokladna")
            ret.IsManager = True
            ret.IsCisnik = True
            ret.IsDesktopLink = True
            Return ret
        End Function


    End Class

    <Runtime.Serialization.DataContract()>
    Public Class JXInterOpParams

        Public Sub New()
            Me.Items = New List(Of JXInterOpParam)()
        End Sub

        ''' <summary>
        ''' Returns Nothing both for a missing key and for a key stored with a Nothing value; use
        ''' Exists to tell the two apart.
        ''' </summary>
        Friend Default ReadOnly Property GetVal(key As JXInterOpKeyEnum) As Object
            Get
                Dim param = Me.ItemGet(key.ToString)
                Return If(param Is Nothing, Nothing, param.V)
            End Get
        End Property

        Friend Default ReadOnly Property GetVal(key As String) As Object
            Get
                Dim param = Me.ItemGet(key)
                Return If(param Is Nothing, Nothing, param.V)
            End Get
        End Property

        Friend ReadOnly Property ItemGet(key As String) As JXInterOpParam
            Get
                ' Returns Nothing when Items is null or empty, so lookups work even if the list
                ' was never set.
                If (Me.Items Is Nothing OrElse Me.Items.Count = 0) Then Return Nothing
                For Each item In Me.Items
                    ' String.Compare with ignoreCase True makes "Mode" and "MODE" the same key;
                    ' the first matching entry wins.
                    If (String.Compare(item.K, key, True) = 0) Then Return item
                Next item
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property Exists(key As JXInterOpKeyEnum) As Boolean
            Get
                Return Me.ItemGet(key.ToString) IsNot Nothing
            End Get
        End Property

        Friend ReadOnly Property Exists(key As String) As Boolean
            Get
                Return Me.ItemGet(key) IsNot Nothing
            End Get
        End Property

        Friend Sub ItemAdd(key As JXInterOpKeyEnum, val As Object)
            Me.ItemAdd(key.ToString, val)
        End Sub

        ''' <summary>
        ''' Stores the key with a Nothing value, which acts as a flag that Exists can test.
        ''' </summary>
        Friend Sub ItemAdd(key As JXInterOpKeyEnum)
            Me.ItemAdd(key.ToString, Nothing)
        End Sub

        ''' <summary>
        ''' Works as an upsert: an existing key, matched case-insensitively, gets its value
        ''' replaced, and no duplicate entry is added.
        ''' </summary>
        Friend Sub ItemAdd(key As String, val As Object)
            Dim existing = Me.ItemGet(key)
            If (existing Is Nothing) Then
                Me.Items.Add(New JXInterOpParam With {.K = key, .V = val})
            Else
                existing.V = val
            End If
        End Sub

        Friend Sub ItemRemove(key As JXInterOpKeyEnum)
            Me.ItemRemove(key.ToString)
        End Sub

        ''' <summary>
        ''' Removing a missing key does nothing; only the first matching entry is removed.
        ''' </summary>
        Friend Sub ItemRemove(key As String)
            Dim existing = Me.ItemGet(key)
            If (existing IsNot Nothing) Then
                Me.Items.Remove(existing)
            End If
        End Sub
        ''' <summary>
        ''' The list is publicly settable, so entries added directly or by deserialization bypass
        ''' ItemAdd's uniqueness; ItemGet then returns the first match.
        ''' </summary>
        <Runtime.Serialization.DataMember()>
        Public Property Items As List(Of JXInterOpParam)

        <Runtime.Serialization.DataContract()>
        Public Class JXInterOpParam
            <Runtime.Serialization.DataMember()>
            Public Property K As String
            <Runtime.Serialization.DataMember()>
            Public Property V As Object
        End Class

    End Class

    <Runtime.Serialization.DataContract()>
  Public Class JXPackageManifest

    Public Sub New()

    End Sub

    ''' <summary>
    ''' A positive filesCnt only presets the list capacity; the list still starts empty. A null
    ''' version leaves Version as Nothing.
    ''' </summary>
    Public Sub New(productAppId As Guid, [version] As Version, filesCnt As Integer)
            Me.ProductAppId = productAppId
            If (version IsNot Nothing) Then Me.Version = version.ToString()
            If (filesCnt > 0) Then
                Me.Files = New List(Of JXPackageFileInfo)(filesCnt)
            Else
                Me.Files = New List(Of JXPackageFileInfo)()
            End If
        End Sub

        <Runtime.Serialization.DataMember(Order:=5)>
        Public Property ProductAppId As Guid

        <Runtime.Serialization.DataMember(Order:=10)>
        Public Property Version As String

        <Runtime.Serialization.DataMember(Order:=20)>
        Public Property Size As Integer

        <Runtime.Serialization.DataMember(Order:=30)>
        Public Property Files As List(Of JXPackageFileInfo)

        Public Property FileManifest As String

        Public Property FilePackage As String

        <Runtime.Serialization.DataContract()>
        <Diagnostics.DebuggerDisplay("Name={Name}")>
        Public Class JXPackageFileInfo
            <Runtime.Serialization.DataMember(Order:=10)>
            Public Property Name As String
            ''' <summary>
            ''' With EmitDefaultValue False, a null FileName or Manifest and a zero Size are omitted
            ''' from the serialized output.
            ''' </summary>
            <Runtime.Serialization.DataMember(Order:=20, EmitDefaultValue:=False)>
            Public Property FileName As String
            <Runtime.Serialization.DataMember(Order:=25, EmitDefaultValue:=False)>
            Public Property Manifest As String
            <Runtime.Serialization.DataMember(Order:=30)>
            Public Property FileVersion As String
            <Runtime.Serialization.DataMember(Order:=40)>
            Public Property DateModified As Date
            <Runtime.Serialization.DataMember(Order:=50, EmitDefaultValue:=False)>
            Public Property Size As Integer
        End Class
    End Class

  ''' <summary>
  ''' Holds the result of decoding a package. The constructor sets only State, so Packages and
  ''' Version stay Nothing until assigned; UpdateForm checks Packages for Nothing before using
  ''' Packages(0).
  ''' </summary>
  Public Class JXPackagesDecompiled

    Public Property State As JXPackagesDecompiledStateEnum

    Public Property Packages As List(Of JXPackageDecompiled)

    Public Property Version As String

    Public Sub New(state As JXPackagesDecompiledStateEnum)
      Me.State = state
    End Sub

    Public Class JXPackageDecompiled
      Public Property Manifest As JXPackageManifest
      Public Property Files As List(Of JXPackageItem)
    End Class
    <Diagnostics.DebuggerDisplay("Name={Name}")>
    Public Class JXPackageItem
      Public Property Name As String
      Public Property Data As Byte()
    End Class

    Public Enum JXPackagesDecompiledStateEnum
      UpToDate
      NeedUpdate
      UpdateNotAvailable
      PackageCorrupted
    End Enum
  End Class

End Namespace
