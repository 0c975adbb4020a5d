Imports System.IO
Imports System.Security.Principal
Imports System.Security.AccessControl

Partial Public Class eibuild
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' For each user folder under each domain folder, copies the domain's template folder over it
    ''' and, when the user folder has an Upload subfolder, gives that account Modify rights on
    ''' Upload.
    ''' </summary>
    Private Function copytemplatefolder(ByVal areafolder As System.IO.DirectoryInfo, ByVal areaname As String)
        For Each domainfolder In areafolder.GetDirectories
            For Each userfolder In domainfolder.GetDirectories
                ' UCase makes the template check case-insensitive, so a folder named Template or
                ' TEMPLATE is never treated as a user.
                If UCase(userfolder.Name) <> "TEMPLATE" Then
                    If Not My.Computer.FileSystem.FileExists(MapPath(eivirtpathtorootitem & "\" & areafolder.Name & "\" & domainfolder.Name & "\" & "template")) Then
                        ' Makes sure the template source exists, so CopyDirectory has a folder to
                        ' copy from; an empty template copies nothing.
                        My.Computer.FileSystem.CreateDirectory(MapPath(eivirtpathtorootitem & "\" & areafolder.Name & "\" & domainfolder.Name & "\" & "template"))
                    End If
                    ' Copies the template's contents into the user folder; overwrite True replaces
                    ' files with the same name, while files that exist only in the user folder
                    ' stay.
                    My.Computer.FileSystem.CopyDirectory(MapPath(eivirtpathtorootitem & "\" & areafolder.Name & "\" & domainfolder.Name & "\" & "template"), MapPath(eivirtpathtorootitem & "\" & areafolder.Name & "\" & domainfolder.Name & "\" & userfolder.Name), True)
                    'SECURITY
                    If My.Computer.FileSystem.DirectoryExists(userfolder.FullName & "\" & "Upload") Then
                        'Add NTFS permissions for current user account to the upload folders
                        Dim userid As New NTAccount(domainfolder.Name, userfolder.Name)
                        'Files added to this folder will be viewable 
                        Dim objACE1 As New FileSystemAccessRule(userid, FileSystemRights.Modify, InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
                        ' Together the two rules cover the whole tree: the
                        ' ContainerInherit/InheritOnly rule reaches subfolders only, and the
                        ' ObjectInherit rule reaches the folder itself and its files.
                        Dim objACE2 As New FileSystemAccessRule(userid, FileSystemRights.Modify, InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
                        ' The list is read from the user folder, so what gets written to Upload is
                        ' the user folder's access list plus the two Modify rules.
                        Dim objACL As DirectorySecurity = Directory.GetAccessControl(userfolder.FullName, AccessControlSections.Access)
                        objACL.AddAccessRule(objACE1)
                        objACL.AddAccessRule(objACE2)
                        Directory.SetAccessControl(userfolder.FullName & "\" & "Upload", objACL)
                    End If
                End If
            Next
        Next
        ' areaname comes back unchanged; the work is all in the folder changes above.
        Return areaname
    End Function
    ''' <summary>
    ''' Replaces the area folder's access list with full control for fixed system accounts and the
    ''' configured names, then grants each user read access along the path to their own folder and
    ''' below it.
    ''' </summary>
    Private Function addNTFSforsecureareasfn(ByVal areafolder As System.IO.DirectoryInfo, ByVal areaname As String)
        Try
            ' Each account gets a pair of rules so full control reaches the folder, its subfolders
            ' and its files.
            Dim objACE1c As New FileSystemAccessRule("Administrators", FileSystemRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
            Dim objACE2c As New FileSystemAccessRule("Administrators", FileSystemRights.FullControl, InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
            Dim objACE1d As New FileSystemAccessRule("CREATOR OWNER", FileSystemRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
            Dim objACE2d As New FileSystemAccessRule("CREATOR OWNER", FileSystemRights.FullControl, InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
            Dim objACE1e As New FileSystemAccessRule("SYSTEM", FileSystemRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
            Dim objACE2e As New FileSystemAccessRule("SYSTEM", FileSystemRights.FullControl, InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
            ' A new, empty list is built instead of editing the existing one, so all earlier
            ' explicit rules on the area folder are dropped when it is written at the end of this
            ' setup.
            Dim objACLc As DirectorySecurity = New DirectorySecurity()

            ' Marks the list protected, so rules from the area folder's parent stop flowing into
            ' it.
            objACLc.SetAccessRuleProtection(True, True)
            objACLc.AddAccessRule(objACE1c)
            objACLc.AddAccessRule(objACE2c)
            objACLc.AddAccessRule(objACE1d)
            objACLc.AddAccessRule(objACE2d)
            objACLc.AddAccessRule(objACE1e)
            objACLc.AddAccessRule(objACE2e)
            ' Names come from the usersandgroupstoapplymodifyaccesstosecureareas setting split on
            ' commas; a name that cannot be mapped to an account throws, which the Catch turns
            ' into a label message.
            For Each eiusertogivefullcontrol In eiusersandgroupstoapplymodifyaccesstosecureareas
                Dim userid As New NTAccount(eiusertogivefullcontrol)
                Dim objACEa As New FileSystemAccessRule(userid, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
                Dim objACEb As New FileSystemAccessRule(userid, FileSystemRights.FullControl, InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)

                objACLc.AddAccessRule(objACEa)
                objACLc.AddAccessRule(objACEb)

            Next
            ' Writes the new list to the area folder before the per-user pass, which then reads it
            ' back and adds to it.
            Directory.SetAccessControl(areafolder.FullName, objACLc)

            For Each domainfolder In areafolder.GetDirectories
                For Each userfolder In domainfolder.GetDirectories
                    If UCase(userfolder.Name) <> "TEMPLATE" Then
                        'user can see userfolder.FullName BUT only lists areafolder.FullName and domainfolder.FullName themselves

                        'domainfolder.Name (customers)
                        'userfolder.Name (customers\username)

                        Dim userid As New NTAccount(domainfolder.Name, userfolder.Name)

                        ' InheritanceFlags.None keeps this rule on the one folder it is added to,
                        ' so a user can list the area and domain folders without the right flowing
                        ' into other users' folders.
                        Dim objACE1a As New FileSystemAccessRule(userid, FileSystemRights.ReadAndExecute, InheritanceFlags.None, PropagationFlags.None, AccessControlType.Allow)
                        Dim objACE1b As New FileSystemAccessRule(userid, FileSystemRights.ReadAndExecute, InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
                        Dim objACE2b As New FileSystemAccessRule(userid, FileSystemRights.ReadAndExecute, InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)


                        ' All three lists are read again on every pass, so rules added for earlier
                        ' users are kept when later users' rules are written.
                        Dim objACLa As DirectorySecurity = Directory.GetAccessControl(areafolder.FullName, AccessControlSections.Access)
                        Dim objACLb As DirectorySecurity = Directory.GetAccessControl(domainfolder.FullName, AccessControlSections.Access)
                        Dim objACLd As DirectorySecurity = Directory.GetAccessControl(userfolder.FullName, AccessControlSections.Access)

                        objACLa.AddAccessRule(objACE1a)
                        objACLb.AddAccessRule(objACE1a)
                        ' The user folder gets the inheriting pair, giving read access to itself,
                        ' its files and its subfolders.
                        objACLd.AddAccessRule(objACE1b)
                        objACLd.AddAccessRule(objACE2b)

                        Directory.SetAccessControl(areafolder.FullName, objACLa)
                        Directory.SetAccessControl(domainfolder.FullName, objACLb)
                        Directory.SetAccessControl(userfolder.FullName, objACLd)

                        'SECURITY
                        If My.Computer.FileSystem.DirectoryExists(userfolder.FullName & "\" & "Upload") Then
                            'Add NTFS permissions for current user account to the upload folders
                            'Files added to this folder will be viewable 
                            Dim objACE4d As New FileSystemAccessRule(userid, FileSystemRights.ReadAndExecute, InheritanceFlags.None, PropagationFlags.None, AccessControlType.Allow)
                            ' objACLd already holds the user folder's list with the new rules; the
                            ' folder-only rule is added and the combined list is written to
                            ' Upload.
                            objACLd.AddAccessRule(objACE4d)
                            Directory.SetAccessControl(userfolder.FullName & "\" & "Upload", objACLd)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any failure stops the rest of the walk; folders changed before it keep their new
            ' rules.
            eibuildupdatepanel1Label1.Text = ex.Message
        End Try
        Return areaname
    End Function
    ''' <summary>
    ''' Returns True only if some rule for the current account or one of its groups allows the whole
    ''' Read (or Write) set and no such rule denies it; with no matching rules it returns False.
    ''' </summary>
    Public Function caniaccessdir(ByVal Path As String, ByVal write As Boolean) As Boolean
        ' A missing folder gives False instead of an exception.
        If Not My.Computer.FileSystem.DirectoryExists(Path) Then Return False

        Dim folder As System.IO.DirectoryInfo = FileIO.FileSystem.GetDirectoryInfo(Path)
        Dim security As System.Security.AccessControl.DirectorySecurity = folder.GetAccessControl
        ' Explicit and inherited rules are both read, with identities as SIDs, so they can be
        ' compared with the current user's SID.
        Dim accessRules As System.Security.AccessControl.AuthorizationRuleCollection = security.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))

        Dim user As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim objCurrentPrincipal As WindowsPrincipal = System.Threading.Thread.CurrentPrincipal

        Dim accessRight As System.Security.AccessControl.FileSystemAccessRule
        Dim denied As Boolean = False
        Dim allowed As Boolean = False
        For i As Integer = 0 To (accessRules.Count - 1)
            accessRight = accessRules.Item(i)
            ' A rule applies when it names the current user directly or a group the thread's
            ' principal belongs to.
            If user.User.Equals(accessRight.IdentityReference) Or objCurrentPrincipal.IsInRole(accessRight.IdentityReference) Then
                If accessRight.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Deny) Then
                    If write Then
                        ' The mask test needs every bit of the Write set: a deny on WriteData
                        ' alone does not count as a write deny.
                        If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then
                            denied = True
                        End If
                    Else
                        If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then
                            denied = True
                        End If
                    End If
                Else
                    If accessRight.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Allow) Then
                        If write Then
                            If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then
                                allowed = True
                            End If
                        Else
                            If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then
                                allowed = True
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' A deny wins regardless of order; for example, an allowed Modify (which includes Write)
        ' plus a matching Write deny gives False.
        If allowed And Not denied Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Applies the same rule to a single file: False when the file is missing, otherwise True only
    ''' when a matching allow exists and no matching deny does.
    ''' </summary>
    Public Function caniaccessfile(ByVal Path As String, ByVal write As Boolean) As Boolean
        If Not My.Computer.FileSystem.FileExists(Path) Then Return False

        Dim targetfile As System.IO.FileInfo = FileIO.FileSystem.GetFileInfo(Path)
        Dim security As System.Security.AccessControl.FileSecurity = targetfile.GetAccessControl
        Dim accessRules As System.Security.AccessControl.AuthorizationRuleCollection = security.GetAccessRules(True, True, GetType(System.Security.Principal.SecurityIdentifier))

        Dim user As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim objCurrentPrincipal As WindowsPrincipal = System.Threading.Thread.CurrentPrincipal

        Dim accessRight As System.Security.AccessControl.FileSystemAccessRule
        Dim denied As Boolean = False
        Dim allowed As Boolean = False
        For i As Integer = 0 To (accessRules.Count - 1)
            accessRight = accessRules.Item(i)
            If user.User.Equals(accessRight.IdentityReference) Or objCurrentPrincipal.IsInRole(accessRight.IdentityReference) Then
                If accessRight.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Deny) Then
                    If write Then
                        If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then
                            denied = True
                        End If
                    Else
                        If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then
                            denied = True
                        End If
                    End If
                Else
                    If accessRight.AccessControlType.Equals(System.Security.AccessControl.AccessControlType.Allow) Then
                        If write Then
                            If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then
                                allowed = True
                            End If
                        Else
                            If (accessRight.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then
                                allowed = True
                            End If
                        End If
                    End If
                End If
            End If
        Next

        If allowed And Not denied Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Capitalises the first letter of each piece and appends splitchar after every piece,
    ''' including the last, e.g. ("a/b", "/") gives "A/B/".
    ''' </summary>
    Public Function eicapitalise(ByVal eistring1 As String, ByVal splitchar As String) As String
        Dim splitstr As String
        Dim myreturnstr_eicapitalise As String = ""
        For Each splitstr In eistring1.Split(New String() {splitchar}, StringSplitOptions.None)
            ' Left and Mid accept empty pieces, so repeated separators survive: ("a//b", "/")
            ' gives "A//B/".
            eistring1 = UCase(Left(splitstr, 1)) & Mid(splitstr, 2)
            myreturnstr_eicapitalise = myreturnstr_eicapitalise & eistring1 & splitchar
        Next
        Return (myreturnstr_eicapitalise)
    End Function
    Private Function escapehandle(ByVal eiptsiescapehandle As String, ByVal escapehandleio As String) As String
        ' An empty or Nothing path falls back to the home menu item.
        If eiptsiescapehandle = "" Then eiptsiescapehandle = eihomemenuitem
        If eiptsiescapehandle Is Nothing Then eiptsiescapehandle = eihomemenuitem
        ' Decoding example: "a%2Fb%20c" is capitalised on "%2F" to "A%2FB%20c%2F", then decoded to
        ' "A/B c/" and trimmed to "A/B c".
        If UCase(escapehandleio) = "IN" Then
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%26", "&")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2F", "/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%5C", "\")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%20", " ")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", " ")
            eiptsiescapehandle = eiptsiescapehandle.Replace("%7E", "~")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd("/")
        End If
        ' Encoding example: "a b/c&d" is capitalised to "A b/C&d/", trimmed, then escaped to
        ' "A%20b%2FC%26d".
        If UCase(escapehandleio) = "OUT" Then
            eiptsiescapehandle = eicapitalise(eiptsiescapehandle, "/")
            eiptsiescapehandle = eiptsiescapehandle.TrimEnd("/")
            eiptsiescapehandle = eiptsiescapehandle.Replace("&", "%26")
            eiptsiescapehandle = eiptsiescapehandle.Replace("\", "%5C")
            ' Replacing "//" first collapses a doubled separator into one %2F, so "a//b" becomes
            ' "A%2FB".
            eiptsiescapehandle = eiptsiescapehandle.Replace("//", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace("/", "%2F")
            eiptsiescapehandle = eiptsiescapehandle.Replace(" ", "%20")
            eiptsiescapehandle = eiptsiescapehandle.Replace("~", "%7E")
            ' A percent sign is never escaped, so an already encoded "%2520" in the input reaches
            ' this line and becomes a plain "%20".
            eiptsiescapehandle = eiptsiescapehandle.Replace("%2520", "%20")
        End If
        ' NUL characters are stripped from both ends in either direction.
        eiptsiescapehandle = eiptsiescapehandle.Trim(Chr(0))
        Return (eiptsiescapehandle)
    End Function
    Private Sub readsettingsfiles()
        If Not My.Computer.FileSystem.FileExists(Server.MapPath("eisettings.ini")) Then
            ' Writes the settings files with their defaults when none exists.
            eierrorchecksettingsfiles()
        End If
        ' Both existence checks resolve to eisettings.ini in the page's own folder.
        If My.Computer.FileSystem.FileExists(MapPath(".") & "\" & "eisettings.ini") Then
            Dim eistempsettingval() As String
            eisettings = System.IO.File.ReadAllLines((MapPath(".") & "\" & "eisettings.ini"))
            ' Sorting the raw lines puts keys in order, because a line starts with its key; the
            ' BinarySearch lookups below depend on that order.
            Array.Sort(eisettings)
            ' An empty file leaves eisettingvar and eisettingval unassigned.
            If UBound(eisettings) <> -1 Then
                ReDim eisettingvar(UBound(eisettings))
                ReDim eisettingval(UBound(eisettings))
                For x As Integer = LBound(eisettings) To UBound(eisettings)
                    ' The line is split on every "=", for example "defaultrootpath=a=b" gives
                    ' "defaultrootpath", "a" and "b".
                    eistempsettingval = eisettings(x).Split("=")
                    If eisettings(x).Contains("=") Then
                        eisettingvar(x) = eistempsettingval(0)
                        eisettingval(x) = eistempsettingval(1)
                        ' Pieces after the second are joined back with "=", so the value in the
                        ' example becomes "a=b"; a line without "=" leaves its key and value
                        ' Nothing.
                        For y As Integer = LBound(eistempsettingval) + 2 To UBound(eistempsettingval)
                            eisettingval(x) = eisettingval(x) & "=" & eistempsettingval(y)
                        Next
                    End If
                Next
            End If
        End If
        ' BinarySearch returns a negative index when a key is absent, and indexing with it throws,
        ' so each of these three keys must be present in the file.
        eidefaultrootpath = eisettingval(Array.BinarySearch(eisettingvar, "defaultrootpath"))
        ' Comma-separated lists become arrays; the third list supplies the names given full
        ' control in addNTFSforsecureareasfn.
        eisecureareasbyloginname = eisettingval(Array.BinarySearch(eisettingvar, "secureareasbyloginname")).Split(",")
        eiusersandgroupstoapplymodifyaccesstosecureareas = eisettingval(Array.BinarySearch(eisettingvar, "usersandgroupstoapplymodifyaccesstosecureareas")).Split(",")
    End Sub
End Class
