' Signing in through LDAP and the admin's LDAP settings, pids 66/661/662, against a slapd of the tests' own.
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>A slapd on 127.0.0.1 with dc=example,dc=com and one user uid=User, userPassword=Password.</summary>
Public Class Slapd
    Implements IDisposable
    ''' <summary>
    ''' A temp folder unique to this fixture holds the config, LDIF and database. Dispose deletes
    ''' it.
    ''' </summary>
    Public ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "slapd-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' A random uid per fixture so that the user row inserted by UserSignsInThroughLdap cannot
    ''' clash with another run.
    ''' </summary>
    Public ReadOnly User As String = "ldap" & Guid.NewGuid().ToString("N").Substring(0, 8), Password As String = "secret1"
    ''' <summary>
    ''' The port is chosen once per fixture and used both by slapd and by PointAt.
    ''' </summary>
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly proc As Process

    Public Sub New()
        ' The mdb backend needs its directory to exist before slapadd writes into it.
        IO.Directory.CreateDirectory(IO.Path.Combine(Dir, "db"))
        Dim conf = IO.Path.Combine(Dir, "slapd.conf"), ldif = IO.Path.Combine(Dir, "data.ldif")
        ' A minimal slapd.conf, lines joined by vbLf: core schema, the mdb module, and one
        ' database for dc=example,dc=com stored in Dir/db.
        IO.File.WriteAllText(conf, "include /etc/ldap/schema/core.schema" & vbLf & "modulepath /usr/lib/ldap" & vbLf & "moduleload back_mdb" & vbLf &
            "database mdb" & vbLf & "suffix ""dc=example,dc=com""" & vbLf & "directory " & Dir & "/db" & vbLf)
        ' Two LDIF entries separated by a blank line: the base entry and the user. The user's uid,
        ' cn and sn are all User and its userPassword is Password.
        IO.File.WriteAllText(ldif, "dn: dc=example,dc=com" & vbLf & "objectClass: dcObject" & vbLf & "objectClass: organization" & vbLf & "dc: example" & vbLf & "o: example" & vbLf & vbLf &
            $"dn: uid={User},dc=example,dc=com" & vbLf & "objectClass: person" & vbLf & "objectClass: uidObject" & vbLf &
            $"uid: {User}" & vbLf & $"cn: {User}" & vbLf & $"sn: {User}" & vbLf & $"userPassword: {Password}" & vbLf)
        ' slapadd loads the LDIF into the database offline. It must finish before slapd starts on
        ' the same files.
        Process.Start("/usr/sbin/slapadd", $"-f {conf} -l {ldif}").WaitForExit()
        proc = Process.Start(New ProcessStartInfo("/usr/sbin/slapd", $"-f {conf} -h ldap://127.0.0.1:{Port}/ -d 0") With {.UseShellExecute = False})
        ' Polls up to 100 times at 100 ms, about ten seconds, until a TCP connection succeeds. If
        ' none does, the constructor still returns and the tests fail later.
        For i = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Binding port 0 lets the OS pick a free port, which is read back before the listener stops.
    ''' Nothing listens there afterwards, which is what the closed-port test uses.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Points the site's LDAP settings at port (simple bind, version 3); gives the old settings to Restore.</summary>
    Public Shared Function PointAt(port As Integer) As String
        ' Snapshots the syssetting row as JSON text before changing it. Restore takes this string
        ' back.
        PointAt = CStr(Db.Exec("SELECT row_to_json(s)::text FROM syssetting s"))
        Db.Exec("UPDATE syssetting SET ldaphostname = '127.0.0.1', ldapport = @p0, ldapversion = 3, ldapbasedn = 'dc=example,dc=com', ldapauthmethod = 1", port)
    End Function

    Public Shared Sub Restore(old As String)
        ' json_populate_record rebuilds a syssetting record from the snapshot. Only the five LDAP
        ' columns are written back, so other columns keep their current values.
        Db.Exec("UPDATE syssetting SET (ldaphostname, ldapport, ldapversion, ldapbasedn, ldapauthmethod) = " &
                "(SELECT ldaphostname, ldapport, ldapversion, ldapbasedn, ldapauthmethod FROM json_populate_record(NULL::syssetting, @p0::json))", old)
    End Sub

    ''' <summary>The site's event log entries holding all the texts.</summary>
    Public Shared Function Events(ParamArray texts() As String) As IEnumerable(Of String)
        ' Keeps the entries containing every given text. With no texts, all entries pass.
        Return SiteConfig.EventLogEntries().Where(Function(t) texts.All(AddressOf t.Contains)).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The process is killed and awaited before the folder is deleted, so slapd no longer holds
        ' the database files.
        proc.Kill()
        proc.WaitForExit()
        IO.Directory.Delete(Dir, True)
    End Sub
End Class

''' <summary>
''' As a class fixture, one Slapd is built for all tests of this class, passed to the constructor,
''' and disposed after the last test.
''' </summary>
Public Class LdapTests
    Implements IClassFixture(Of Slapd)
    Private ReadOnly ldap As Slapd

    Public Sub New(ldap As Slapd)
        Me.ldap = ldap
    End Sub

    <Fact>
    Public Sub UserSignsInThroughLdap()
        ' PointAt runs before Try so that Finally always has the old settings to restore.
        Dim old = Slapd.PointAt(ldap.Port)
        Try
            SiteConfig.Configure("LDAPAuthentication=ON")
            Dim b As New Browser
            b.Login(ldap.User, ldap.Password)                               ' right LDAP password, but not in the database
            Assert.Contains(Resources.Resource.ERROR04, b.Html)
            ' The user row uses the LDAP uid as both serial and name, with a database password
            ' different from the LDAP one.
            Db.Exec("INSERT INTO users (serialno, username, password, role) VALUES (@p0, @p0, 'dbpassword', '2')", ldap.User)
            b.Login(ldap.User, "dbpassword")                                ' the database password counts for nothing
            Assert.Contains(Resources.Resource.ERROR09, b.Html)
            b.Login(ldap.User, ldap.Password)
            Assert.EndsWith("default.aspx?pid=1", b.Url.ToString(), StringComparison.OrdinalIgnoreCase)
            Assert.Contains("default.aspx?pid=5", b.Html)                  ' the approver's menu (role 2)
            Assert.DoesNotContain("default.aspx?pid=6""", b.Html)
            Assert.Equal(2, Slapd.Events("InstanceID: 5211", "Username: " & ldap.User).Count())  ' only the two refusals, not the success
            ' Login reopens the login page, so the same browser can sign in as another user.
            b.Login("isecadmin", "admin123")                                ' the built-in admin still signs in against the database
            Assert.Contains("default.aspx?pid=6", b.Html)
        Finally
            Slapd.Restore(old)
            ' Removes the row inserted above so a later run starts with the user unknown to the
            ' database.
            Db.Exec("DELETE FROM users WHERE serialno = @p0", ldap.User)
            SiteConfig.Configure("LDAPAuthentication=OFF")
        End Try
    End Sub

    ''' <summary>pid 66 -> 661 -> Yes: the new settings are tried (mode 1) and, when the server answers, saved.</summary>
    Private Function ChangePort(port As Integer) As Browser
        ' Signs in as admin, changes only the port on pid 66, and checks that the confirm page 661
        ' shows it before pressing Yes.
        Dim b As New Browser
        b.Login("isecadmin", "admin123")
        b.Open("default.aspx?pid=66")
        b.Submit("BtnChange", "txtPort", CStr(port))
        Assert.Contains("pid=661", b.Url.ToString())
        Assert.Contains(">" & port & "<", b.Html)
        b.Submit("btnYes")
        Return b
    End Function

    <Fact>
    Public Sub AdminSavesLdapSettingsAfterASuccessfulTest()
        ' Starts from a closed port so a saved ldapport equal to ldap.Port proves the save
        ' happened.
        Dim old = Slapd.PointAt(Slapd.FreePort())
        Try
            Dim b = ChangePort(ldap.Port)
            Assert.EndsWith("pid=662&Connection=G", b.Url.ToString())
            Assert.Contains("LDAP 設定を変更しました。", b.Html)
            Assert.Equal(ldap.Port, CInt(Db.Exec("SELECT ldapport FROM syssetting")))
            ' Event 5209 must carry the new port number.
            Assert.NotEmpty(Slapd.Events("InstanceID: 5209", "New Port number: " & ldap.Port))
        Finally
            Slapd.Restore(old)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsTestAgainstAClosedPortFailsAndSavesNothing()
        ' Starts from the working port, which the failed test must leave unchanged.
        Dim old = Slapd.PointAt(ldap.Port)
        Try
            Dim closed = Slapd.FreePort()
            ' A direct call to the LDAP check against the closed port must return False before the
            ' same port is tried through the pages.
            Assert.False(TORDALOR.Web.Components.BU.LDAPManagement.LDAPOperator.LDAPAuthentication(1, "127.0.0.1", closed, "", "", "dc=example,dc=com", 1, 3))
            Dim b = ChangePort(closed)
            Assert.EndsWith("pid=662&Connection=NG", b.Url.ToString())
            Assert.Contains("LDAP サーバーとの接続に失敗しました。", b.Html)
            Assert.Equal(ldap.Port, CInt(Db.Exec("SELECT ldapport FROM syssetting")))
        Finally
            Slapd.Restore(old)
        End Try
    End Sub
End Class
