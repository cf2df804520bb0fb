using System;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using CloudBackupServer;
using ValvaNix;
using Xunit;

public class ValvaNixBackupClientTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "valvanix-" + Guid.NewGuid().ToString("N"));
    readonly BackupServer server;

    public ValvaNixBackupClientTests()
    {
        Directory.CreateDirectory(dir);
        TcpListener l = new TcpListener(IPAddress.Loopback, 0);
        l.Start();
        int port = ((IPEndPoint)l.LocalEndpoint).Port;
        l.Stop();
        server = new BackupServer(port, Path.Combine(dir, "server"));
        server.Start();
    }

    public void Dispose()
    {
        server.Stop();
        Directory.Delete(dir, true);
    }

    ValvaNixBackupClient Client()
    {
        return new ValvaNixBackupClient { ServerURL = server.Url, ClientID = "C1", ServerUID = "S1" };
    }

    string MakeFile(string name, byte[] content)
    {
        string fn = Path.Combine(dir, name);
        File.WriteAllBytes(fn, content);
        return fn;
    }

    static byte[] RandomBytes(int n)
    {
        byte[] b = new byte[n];
        new Random(7).NextBytes(b);
        return b;
    }

    static string Sha256(string fn)
    {
        using (SHA256 sha = SHA256.Create()) return BitConverter.ToString(sha.ComputeHash(File.ReadAllBytes(fn))).Replace("-", "");
    }

    // What the server would do: open the RSA-OAEP sealed key and IV, AES-256-CBC decrypt, gunzip.
    byte[] Decrypt(string id)
    {
        string[] keys = server.Metadata(id)["encryptionkeys"].Split('.');
        using (Aes aes = Aes.Create())
        {
            aes.Key = server.Key.Decrypt(Convert.FromBase64String(keys[0]), true);
            aes.IV = server.Key.Decrypt(Convert.FromBase64String(keys[1]), true);
            using (FileStream fs = File.OpenRead(server.DataFile(id)))
            using (CryptoStream cs = new CryptoStream(fs, aes.CreateDecryptor(), CryptoStreamMode.Read))
            using (GZipStream gz = new GZipStream(cs, CompressionMode.Decompress))
            using (MemoryStream ms = new MemoryStream())
            {
                gz.CopyTo(ms);
                return ms.ToArray();
            }
        }
    }

    [Fact]
    public void FullUpload_DecryptsBackToOriginal()
    {
        string fn = MakeFile("db.bkp", RandomBytes(300000));
        ValvaNixBackupClient c = Client();
        c.Run(fn, null);

        Assert.Equal(ValvaNixBackupClient.States.Complete, c.CurrentStatus.State);
        string id = Assert.Single(server.Uploads());
        Assert.Equal("0", server.Metadata(id)["isdelta"]);
        Assert.Equal(Sha256(fn), server.Metadata(id)["hash"]);
        Assert.Equal(File.ReadAllBytes(fn), Decrypt(id));
        Assert.False(File.Exists(fn + ".AES"));
    }

    [Fact]
    public void SecondUploadOfSameFile_IsSkipped()
    {
        string fn = MakeFile("db.bkp", RandomBytes(1000));
        Client().Run(fn, null);
        ValvaNixBackupClient c = Client();
        c.Run(fn, null);

        Assert.Equal(ValvaNixBackupClient.States.Complete, c.CurrentStatus.State);
        Assert.Equal("Server already has the file", c.CurrentStatus.Message);
        Assert.Single(server.Uploads());
    }

    [Fact]
    public void DeltaUpload_RebuildsNewFileFromBase()
    {
        byte[] content = RandomBytes(300000);
        string basefn = MakeFile("base.bkp", content);
        Client().Run(basefn, null);
        content[1000] ^= 0xFF;
        string newfn = MakeFile("db.bkp", content);

        ValvaNixBackupClient c = Client();
        c.Run(newfn, basefn);

        Assert.Equal(ValvaNixBackupClient.States.Complete, c.CurrentStatus.State);
        string id = server.FindByHash(Sha256(newfn));
        Assert.Equal("1", server.Metadata(id)["isdelta"]);
        Assert.Equal(Sha256(basefn), server.Metadata(id)["deltaonhash"]);
        Assert.True(new FileInfo(server.DataFile(id)).Length < 10000);
        string patch = MakeFile("patch.vcdiff", Decrypt(id));
        string rebuilt = Path.Combine(dir, "rebuilt.bkp");
        ValvaNixBackupClient.ApplyPatch(basefn, patch, rebuilt);
        Assert.Equal(content, File.ReadAllBytes(rebuilt));
    }

    [Fact]
    public void MissingClientID_FailsAndThrows()
    {
        ValvaNixBackupClient c = new ValvaNixBackupClient { ServerURL = server.Url, ServerUID = "S1" };
        Exception ex = Assert.Throws<Exception>(() => c.Run(MakeFile("db.bkp", new byte[10]), null));

        Assert.Equal("ClientID required", ex.Message);
        Assert.Equal(ValvaNixBackupClient.States.Failed, c.CurrentStatus.State);
        Assert.Empty(server.Uploads());
    }

    [Fact]
    public void HumanizeBytes_UsesBKbAndMbAsLargestUnit()
    {
        System.Globalization.CultureInfo saved = System.Threading.Thread.CurrentThread.CurrentCulture;
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture;
        try
        {
            ValvaNixBackupClient c = Client();
            Assert.Equal("1,023.00 b", c.HumanizeBytes(1023));
            Assert.Equal("1.50 Kb", c.HumanizeBytes(1536));
            Assert.Equal("5,120.00 Mb", c.HumanizeBytes(5L << 30));
        }
        finally
        {
            System.Threading.Thread.CurrentThread.CurrentCulture = saved;
        }
    }
}
