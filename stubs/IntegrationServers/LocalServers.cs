// Starts the file-transfer servers the day exports upload to, each on 127.0.0.1:<free port> with one user whose
// files land in Folder, and stops it on Dispose:
// - FtpServer (NordeNor): Debian's FTP server library pyftpdlib (package python3-pyftpdlib), /usr/bin/python3 -m pyftpdlib;
// - SftpServer (Zenriren): sftp_server.py beside this assembly (paramiko, package python3-paramiko).
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace IntegrationServers
{
    public abstract class LocalServer : IDisposable
    {
        public readonly int Port;
        public readonly string Folder;
        private readonly Process process;

        protected LocalServer(string folder, Func<int, string> args)
        {
            Folder = Directory.CreateDirectory(folder).FullName;
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            Port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            process = Process.Start(new ProcessStartInfo("/usr/bin/python3", args(Port))
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
            process.OutputDataReceived += (s, e) => { };
            process.ErrorDataReceived += (s, e) => { };
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
            for (var i = 0; i < 100; i++)
            {
                if (process.HasExited) throw new InvalidOperationException("/usr/bin/python3 " + args(Port) + " exited with " + process.ExitCode);
                try { using (new TcpClient("127.0.0.1", Port)) return; }
                catch (SocketException) { Thread.Sleep(100); }
            }
            throw new TimeoutException("no server on port " + Port);
        }

        public void Dispose()
        {
            try { if (!process.HasExited) process.Kill(); process.WaitForExit(5000); } catch (Exception) { }
        }
    }

    public class FtpServer : LocalServer
    {
        public FtpServer(string folder, string user, string password)
            : base(folder, port => "-m pyftpdlib -i 127.0.0.1 -p " + port + " -w -d \"" + Path.GetFullPath(folder) + "\" -u " + user + " -P " + password) { }

        /// <summary>The FTP folder URL, ending in "/".</summary>
        public string Url => "ftp://127.0.0.1:" + Port + "/";
    }

    public class SftpServer : LocalServer
    {
        public SftpServer(string folder, string user, string password)
            : base(folder, port => "\"" + Path.Combine(Path.GetDirectoryName(new Uri(typeof(SftpServer).Assembly.CodeBase).LocalPath), "sftp_server.py") + "\" \""
                + Path.GetFullPath(folder) + "\" " + port + " " + user + " " + password) { }
    }
}
