Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal

Namespace SOLROTIATools
    Public NotInheritable Class Standard
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Default connection values for LocalDB with integrated security, which is why User and
        ''' Password are empty.
        ''' </summary>
        Public NotInheritable Class LocalDb

            Private Sub New()

            End Sub

            Private Shared _Server As String = "(localdb)\MSSQLLocalDB"
            Private Shared _Database As String = "SOLROTIATools"
            Private Shared _User As String = ""
            Private Shared _Password As String = ""
            Private Shared _IntegradedSecurity As Boolean = True

            Public Shared ReadOnly Property Server As String
                Get
                    Return _Server
                End Get
            End Property

            Public Shared ReadOnly Property Database As String
                Get
                    Return _Database
                End Get
            End Property

            Public Shared ReadOnly Property User As String
                Get
                    Return _User
                End Get
            End Property

            Public Shared ReadOnly Property Password As String
                Get
                    Return _Password
                End Get
            End Property

            Public Shared ReadOnly Property IntegradedSecurity As Boolean
                Get
                    Return _IntegradedSecurity
                End Get
            End Property

            ''' <summary>
            ''' Gets the default path of the Local DB. The folder would be created if not exists.
            ''' </summary>
            ''' <returns></returns>
            Public Shared ReadOnly Property Path As String
                Get
                    Try
                        ' Sits under CommonApplicationData so all users of the machine share the
                        ' same folder.
                        Dim localDbDir = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "LocalDB")
                        If Not Directory.Exists(localDbDir) Then
                            ' The access rule is only added when this call creates the folder; an
                            ' existing folder keeps its rights.
                            Directory.CreateDirectory(localDbDir)
                            SetDirectoryAccess(localDbDir)
                        End If

                        Return localDbDir
                    Catch ex As Exception
                        ' No access rights
                        Return ""
                    End Try
                End Get
            End Property


            ''' <summary>
            ''' Adds full control for Authenticated Users to the existing rules, so any signed-in
            ''' user can write here. The rule is inherited by the folder's files and subfolders, so
            ''' database files one user creates there can be written by the others.
            ''' </summary>
            Private Shared Sub SetDirectoryAccess(directory As String)
                'Get a DirectoryInfo object for the directory name.
                Dim dirInfo As New DirectoryInfo(directory)
                'Get a DirectorySecurity object that represents 
                'the current security settings.
                Dim dirSecurity As DirectorySecurity = dirInfo.GetAccessControl()
                'Add the SecurityIdentifier object to the directory
                'access rule collection with full control access.
                Dim sid As New SecurityIdentifier(WellKnownSidType.AuthenticatedUserSid, Nothing)

                With dirSecurity
                    .AddAccessRule(New FileSystemAccessRule(sid, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                End With
                'Set the access control to the added rules.
                dirInfo.SetAccessControl(dirSecurity)

            End Sub
        End Class

    End Class

End Namespace
