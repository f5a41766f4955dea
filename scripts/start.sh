#!/bin/bash
# Starts the stand-ins and the program as a school's PC would: prepares the machine (setup.sh), gives
# the program its own settings in Melvirel.exe.config (the connection to the SQL Server stand-in
# encrypted as the program stores it; every other server and URL at 127.0.0.1), creates the catalog
# with the program's schema if it is new, and runs Melvirel.exe under Mono (under Xvfb when there is
# no display; its message boxes then wait there unanswered, so give it a DISPLAY to see and answer
# them). MELVIREL_CATALOG names the catalog (default Absence).
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
source "$ROOT/scripts/setup.sh"
set -e
cd "$ROOT"
export MELVIREL_CATALOG="${MELVIREL_CATALOG:-Absence}"
export MELVIREL_EXE="$ROOT/src/bin/Debug/net48/Melvirel.exe"
# Nothing listens on port 1: the central server, the update server and the public-IP lookups fail
# at once, as they do for a school that cannot reach them.
export MELVIREL_NOWHERE="127.0.0.1:1"

# user32.dll (frmMain's idle timer) → stubs/Windows/user32.c
mkdir -p .run/windows
if ! command -v gcc >/dev/null || ! dpkg -s libxss1 >/dev/null 2>&1; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y gcc libc6-dev libxss1
fi
gcc -shared -fPIC -O2 -o .run/windows/libuser32.so stubs/Windows/user32.c -ldl
export MELVIREL_USER32="$ROOT/.run/windows/libuser32.so"

# The program's settings in Melvirel.exe.config (its user settings' defaults; the connection values
# encrypted with the program's own MyModule.Encrypt and key, as it stores them), and the catalog with
# its schema (src/Database/Schema.sql, batches split at GO as AlterDatabase.caa splits them), since
# LookUpDatabase reads Settings before caa runs. A small C# program (mcs, Mono) does it.
mkdir -p .run/start
cat > .run/start/Prepare.cs <<'EOF'
using System; using System.Collections.Generic; using System.Data.SqlClient; using System.IO; using System.Linq;
using System.Reflection; using System.Xml.Linq;
static class Prepare {
    static void Main() {
        Func<string, string> Env = Environment.GetEnvironmentVariable;
        var exe = Env("MELVIREL_EXE");
        var encrypt = Assembly.LoadFrom(exe).GetType("Melvirel.MyModule").GetMethod("Encrypt", BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static);
        Func<string, string> Enc = v => (string)encrypt.Invoke(null, new object[] { v, "ENCRYPTION_KEY_PLACEHOLDER" });
        var server = "127.0.0.1\\SQLEXPRESS," + Env("MELVIREL_SQL_PORT");
        var nowhere = "http://" + Env("MELVIREL_NOWHERE") + "/";
        var settings = new Dictionary<string, string> {
            {"DataSource", Enc(server)}, {"InitialCatalog", Enc(Env("MELVIREL_CATALOG"))},
            {"UserID", Enc(Env("MELVIREL_SQL_LOGIN"))}, {"Password", Enc(Env("MELVIREL_SQL_PASSWORD"))},
            {"DatabasePath", Enc("\\\\127.0.0.1\\Melvirel\\")}, {"ServerUserName", Enc("")}, {"ServerPassword", Enc("")},
            {"DS_Public", "127.0.0.1\\SQLEXPRESS,1"}, {"DS_Local", "127.0.0.1\\SQLEXPRESS,1"},
            {"UpdateUrl", nowhere}, {"UpdateMirrorUrl", nowhere + "files/"}, {"InternetCheckUrl", nowhere},
            {"PublicIPResolver", "127.0.0.1"}, {"PublicIPUrl", nowhere}, {"PublicIPUrl2", nowhere + "ip.php"},
            {"Melvirel_cy_com_websms_www_WebsmsService", Env("MELVIREL_WEBSMS_URL") ?? nowhere + "webservices/soap.php"},
            {"SmsCytaUrl", nowhere + "sendsms.aspx"}, {"SmsMicroSmsUrl", nowhere + "sendapixmlsms.asp"}, {"SmsEasySmsUrl", nowhere + "api"},
            {"SmsSendMeSmsUrl", nowhere + "sendapixmlsms.asp"}, {"SmsGtDigitalUrl", nowhere + "sendsms.aspx"}};
        var sys = ", System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089";
        var config = XDocument.Load(exe + ".config");
        config.Root.Elements().Where(e => new[] {"configSections", "userSettings", "applicationSettings", "dllmap"}.Contains(e.Name.LocalName)).Remove();
        // Mono takes the defaults of user-scoped settings, too, from the applicationSettings section
        // (it reads userSettings only from user.config).
        config.Root.AddFirst(new XElement("configSections",
            new XElement("sectionGroup", new XAttribute("name", "applicationSettings"), new XAttribute("type", "System.Configuration.ApplicationSettingsGroup" + sys),
                new XElement("section", new XAttribute("name", "Melvirel.My.MySettings"), new XAttribute("type", "System.Configuration.ClientSettingsSection" + sys),
                    new XAttribute("requirePermission", "false")))));
        config.Root.Add(new XElement("applicationSettings", new XElement("Melvirel.My.MySettings", settings.Select(kv =>
                new XElement("setting", new XAttribute("name", kv.Key), new XAttribute("serializeAs", "String"), new XElement("value", kv.Value))))),
            new XElement("dllmap", new XAttribute("dll", "user32.dll"), new XAttribute("target", Env("MELVIREL_USER32"))));
        config.Save(exe + ".config");

        var login = ";User ID=" + Env("MELVIREL_SQL_LOGIN") + ";Password=" + Env("MELVIREL_SQL_PASSWORD");
        using (var cn = new SqlConnection("Data Source=" + server + ";Initial Catalog=master" + login)) {
            cn.Open();
            var exists = new SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = @name", cn);
            exists.Parameters.AddWithValue("@name", Env("MELVIREL_CATALOG"));
            if ((int)exists.ExecuteScalar() == 0)
                new SqlCommand("CREATE DATABASE [" + Env("MELVIREL_CATALOG").Replace("]", "]]") + "]", cn).ExecuteNonQuery();
        }
        using (var cn = new SqlConnection("Data Source=" + server + ";Initial Catalog=" + Env("MELVIREL_CATALOG") + login)) {
            cn.Open();
            var sql = "";
            foreach (var line in File.ReadAllLines(Path.Combine(Path.GetDirectoryName(exe), "Database", "Schema.sql")).Concat(new[] {"GO"})) {
                if (line.Trim().ToUpper() == "GO") { if (sql.Trim() != "") new SqlCommand(sql, cn).ExecuteNonQuery(); sql = ""; }
                else sql += line + "\n";
            }
        }
    }
}
EOF
mcs -nologo -r:System.Data.dll -r:System.Xml.Linq.dll -out:.run/start/Prepare.exe .run/start/Prepare.cs
mono .run/start/Prepare.exe

# Under Mono, My.Settings.Save writes every user setting to the user's user.config, those the program
# did not change as empty values (a Mono bug), and that file would override the settings above on
# the next start; so each start begins from Melvirel.exe.config.
rm -f "${XDG_DATA_HOME:-$HOME/.local/share}"/Melvirel/Melvirel.exe_*/user.config

cd "$(dirname "$MELVIREL_EXE")"
if [ -n "$DISPLAY" ]; then
    exec mono Melvirel.exe "$@"
else
    exec xvfb-run -a mono Melvirel.exe "$@"
fi
