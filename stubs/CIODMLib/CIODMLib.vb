' Stand-in for the Windows Indexing Service admin library (CIODMLib), which can't be had off Windows.
' Only the members that src/ calls. It keeps catalogs and scopes in the registry where the pages read them:
' HKLM\SYSTEM\CurrentControlSet\Control\ContentIndex\Catalogs\<catalog>, subkey Scopes, one value per scope
' named by the scope's path, data "<alias>,<user>,<flags>". It indexes nothing.
Imports Microsoft.Win32

Namespace CIODMLib

    Public Class AdminIndexServer
        Protected Const ContentIndexKey As String = "SYSTEM\CurrentControlSet\Control\ContentIndex"
        Protected Const CatalogsKey As String = ContentIndexKey & "\Catalogs"

        ' The service's state: 1 running, 0 stopped.
        Public Sub Start()
            Registry.LocalMachine.CreateSubKey(ContentIndexKey).SetValue("Running", 1, RegistryValueKind.DWord)
        End Sub

        Public Sub [Stop]()
            Registry.LocalMachine.CreateSubKey(ContentIndexKey).SetValue("Running", 0, RegistryValueKind.DWord)
        End Sub

        ' Whether the service starts with the machine.
        Public Sub EnableCI(ByVal enable As Boolean)
            Registry.LocalMachine.CreateSubKey(ContentIndexKey).SetValue("EnableCI", If(enable, 1, 0), RegistryValueKind.DWord)
        End Sub

        Public Function AddCatalog(ByVal catalogName As String, ByVal catalogLocation As String) As CatAdm
            Dim catalogs As RegistryKey = Registry.LocalMachine.CreateSubKey(CatalogsKey)
            If catalogs.OpenSubKey(catalogName) IsNot Nothing Then
                Throw New ArgumentException("Catalog " & catalogName & " already exists.")
            End If
            With catalogs.CreateSubKey(catalogName)
                .SetValue("Location", catalogLocation)
                .CreateSubKey("Scopes")
            End With
            Return GetCatalogByName(catalogName)
        End Function

        Public Function GetCatalogByName(ByVal catalogName As String) As CatAdm
            Dim catalog As RegistryKey = Registry.LocalMachine.OpenSubKey(CatalogsKey & "\" & catalogName, True)
            If catalog Is Nothing Then Throw New ArgumentException("Catalog " & catalogName & " does not exist.")
            Return New CatAdm(catalog.CreateSubKey("Scopes"))
        End Function
    End Class

    Public Class AdminIndexServerClass
        Inherits AdminIndexServer
    End Class

    Public Class CatAdm
        Private ReadOnly scopes As RegistryKey

        Friend Sub New(ByVal scopesKey As RegistryKey)
            scopes = scopesKey
        End Sub

        Public Function AddScope(ByVal path As String, ByVal excludeScope As Boolean, Optional ByVal logonName As String = "", Optional ByVal password As String = "") As ScopeAdm
            ' The password argument is never stored here, unlike the Indexing Service admin
            ' library, which uses it with the logon name to reach the scope's files.
            scopes.SetValue(path, "," & logonName & "," & If(excludeScope, 0, 1))
            Return New ScopeAdm(scopes, path)
        End Function

        Public Function GetScopeByAlias(ByVal scopeAlias As String) As ScopeAdm
            For Each path As String In scopes.GetValueNames()
                If CStr(scopes.GetValue(path)).Split(","c)(0) = scopeAlias Then Return New ScopeAdm(scopes, path)
            Next
            Throw New ArgumentException("No scope with alias " & scopeAlias & ".")
        End Function
    End Class

    Public Class ScopeAdm
        Private ReadOnly scopes As RegistryKey
        Private ReadOnly scopePath As String

        Friend Sub New(ByVal scopesKey As RegistryKey, ByVal path As String)
            scopes = scopesKey
            scopePath = path
        End Sub

        ' The alias is the first field of the scope's value.
        Public Property [Alias]() As String
            Get
                Return CStr(scopes.GetValue(scopePath)).Split(","c)(0)
            End Get
            Set(ByVal value As String)
                Dim fields As String() = CStr(scopes.GetValue(scopePath)).Split(","c)
                fields(0) = value
                scopes.SetValue(scopePath, String.Join(",", fields))
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return scopePath
        End Function
    End Class

End Namespace
