/*
 * Backs up one file to a remote server over the tus resumable-upload protocol, encrypting it with
 * a fresh AES key that is sealed with the server's RSA public key. Run checks the client and
 * server IDs, skips the upload when the server already knows the file's SHA-256, fetches the PEM
 * public key, and then sends either an xdelta3 patch against a base file the server already holds
 * or the whole file. Each step reports through one shared Status object and the StatusUpdated
 * event. Failures go through AbortWithError, which marks the state Aborted, deletes the temporary
 * files and throws.
 */
using System;
using System.Net;
using System.IO;
using System.Collections.Generic;
namespace ValvaNix
{

    /// <summary>
    /// One instance keeps one Status object and one list of temporary files for its whole life, so
    /// Run is meant to be driven once per instance.
    /// </summary>
    public class ValvaNixBackupClient
    {

        /// <summary>
        /// Test switches read only by EncryptFile, which appends extra bytes to the encrypted
        /// output when either is set.
        /// </summary>
        public bool TESTING_CORRUPT_ENCRYPTED = false;
        public bool TESTING_CORRUPT_COMPRESS = false;

        /// <summary>
        /// Base address for every request below: the public-key endpoint, the hash lookup and the
        /// upload URL.
        /// </summary>
        public string ServerURL = "https://backup.example";

        private string _ClientID;
        private string _ServerUID;
        /// <summary>
        /// Cancellation is polled only inside the upload progress callback, so a cancel request
        /// takes effect only while bytes are being sent.
        /// </summary>
        public System.Threading.CancellationTokenSource cts = new System.Threading.CancellationTokenSource();

        /// <summary>
        /// Filled by EncryptFile and emptied of files by CleanupNow. The list itself is never
        /// cleared, so a later cleanup retries the same paths.
        /// </summary>
        List<string> filestodelete = new List<string>();

        private Status _CurrentStatus;
        public ValvaNixBackupClient()
        {
            // Status must exist before anything calls Update or SetState, because both write into
            // it without a null check.
            CurrentStatus = new Status();

            // Certificates are validated normally.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = ValidateServerCertificate;
            // The validation callback and protocol set are process-wide ServicePointManager
            // settings, so they apply to every HTTP connection in the application, not just this
            // client's. If the runtime rejects the widest protocol combination, it falls back to a
            // narrower set and finally to Tls alone.
            try
            {
                try
                {
                    System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls13 | SecurityProtocolType.Tls12 | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls;
                }
                catch (Exception ex)
                {
                    System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                }
            }
            catch (Exception ex)
            {
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls;
            }
        }
        public string ClientID
        {
            get { return _ClientID; }
            set { _ClientID = value; }
        }
        public string ServerUID
        {
            get { return _ServerUID; }
            set { _ServerUID = value;  }
        }
        /// <summary>
        /// Accepts a server certificate only when the platform's own chain and name checks report
        /// no errors.
        /// </summary>
        private static bool ValidateServerCertificate(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }
        /// <summary>
        /// Errors from each delete are swallowed, so a file that is already gone or locked does not
        /// stop the rest from being tried.
        /// </summary>
        void CleanupNow()
        {
            foreach (string fn in filestodelete)
            {
                try
                {
                    My.MyProject.Computer.FileSystem.DeleteFile(fn);

                }
                catch (Exception ex) { };
            }
        }

        /// <summary>
        /// Always throws after reporting, so the caller's stack unwinds. Run and the helpers
        /// therefore stop at the first failure, with the state left as Aborted.
        /// </summary>
        public void AbortWithError(string msg)
        {
            SetState(ValvaNixBackupClient.States.Aborted, msg);
            throw new Exception(msg);
        }
        //Updates the UI with messages from the uploader class
        public void SetState(States s, string msg)
        {
            // Cleanup runs before the new state is stored, so handlers first see "cleaning up"
            // under the previous state and then the final state with msg.
            if (s == States.Aborted || s == States.Complete)
            {
                Update("cleaning up");
                CleanupNow();
            }

            // Handlers run synchronously on the calling thread and receive the same Status
            // instance every time, not a copy.
            CurrentStatus.State = s;
            CurrentStatus.Message = msg;
            //Raise Event
            if (StatusUpdatedEvent != null) StatusUpdatedEvent(CurrentStatus);
        }
        /// <summary>
        /// Changes only the message and keeps the current state, which is how progress text is
        /// reported in the middle of a step.
        /// </summary>
        public void Update(string msg)
        {
            CurrentStatus.Message = msg;
            //Raise Event
            if (StatusUpdatedEvent != null) StatusUpdatedEvent(CurrentStatus);
        }
        public Status CurrentStatus
        {
            get { return _CurrentStatus; }
            set { _CurrentStatus = value; }
        }

        /// <summary>
        /// Handlers receive the live Status object that the client keeps mutating after the call
        /// returns.
        /// </summary>
        public delegate void StatusUpdatedEventHandler(Status s);
        public enum States
        {
            Created,
            Running,
            Aborted,
            Complete,
            /// <summary>
            /// Failed shares its value with Aborted, so a state that is compared or printed cannot
            /// tell the two apart.
            /// </summary>
            Failed = Aborted
        }
        /// <summary>
        /// Mutable snapshot of progress, shared between the client and its listeners. The progress
        /// fields are written by EncryptFile and by the upload callback.
        /// </summary>
        public class Status
        {
            public Status()
            {
                State = ValvaNixBackupClient.States.Created;
                Aborted = false;
                Message = "";
            }
            States _State;
            public States State
            {
                get { return _State; }
                set { _State = value; }
            }

            bool _Aborted;
            public bool Aborted
            {
                get { return _Aborted; }
                set { _Aborted = value; }
            }

            string _Message;
            public string Message
            {
                get { return _Message; }
                set { _Message = value; }
            }
            long _ProgressMax;
            public long ProgressMax
            {
                get { return _ProgressMax; }
                set { _ProgressMax = value; }
            }
            long _ProgressValue;
            public long ProgressValue
            {
                get { return _ProgressValue; }
                set { _ProgressValue = value; }
            }
            /// <summary>
            /// Percentage rounded to two places. For example, 50 of 200 gives 25.00.
            /// </summary>
            public decimal ProgressPercentage
            {
                get
                {
                    // A zero maximum, as before any progress is set, returns 0 instead of dividing
                    // by zero.
                    if (ProgressMax == 0) return 0;
                    return (decimal)Math.Round(((double)ProgressValue / (double)ProgressMax) * 100, 2);
                }
            }
            decimal _BytesTransferred;
            public decimal BytesTransferred
            {
                get { return _BytesTransferred; }
                set { _BytesTransferred = value; }
            }
        }
        /// <summary>
        /// JSON shape read by DataContractJsonSerializer. It is used for the public-key response
        /// and also for the hash-lookup response, where only success and message are used.
        /// </summary>
        [System.Runtime.Serialization.DataContractAttribute()]
        private class ServerPublicKey
        {
            private bool _success;
            [System.Runtime.Serialization.DataMember()]
            public bool success
            {
                get { return _success; }
                set { _success = value; }
            }
            private string _message;
            [System.Runtime.Serialization.DataMember()]
            public string message
            {
                get { return _message; }
                set { _message = value; }
            }
            private string _public_key;
            [System.Runtime.Serialization.DataMember()]
            public string public_key
            {
                get { return _public_key; }
                set { _public_key = value; }
            }
        }
        /// <summary>
        /// UploadFileTus replaces fileURL with the address returned by the server when the upload
        /// has to be created.
        /// </summary>
        private class UploadRequest
        {
            public string fileURL;
            public FileInfo fi;
            public Dictionary<string, string> MetaData;
        }

        /// <summary>
        /// Serializable so GoEncryptFile can write it out as JSON. EncryptedPayload carries the
        /// RSA-sealed AES key and IV.
        /// </summary>
        [System.Runtime.Serialization.DataContractAttribute()]
        private class EncryptFileResult
        {
            string _encryptedFN;
            [System.Runtime.Serialization.DataMember()]
            public string encryptedFN
            {
                get { return _encryptedFN; }
                set { _encryptedFN = value; }
            }
            string _EncryptedPayload;
            [System.Runtime.Serialization.DataMember()]
            public string EncryptedPayload
            {
                get { return _EncryptedPayload; }
                set { _EncryptedPayload = value; }
            }
            string _hash;
            [System.Runtime.Serialization.DataMember()]
            public string hash {
                get { return _hash; }
                set { _hash = value; }
            }
        }
        /// <summary>
        /// The Synchronized accessors lock the instance, so subscribing and unsubscribing from
        /// different threads do not lose handlers.
        /// </summary>
        public event StatusUpdatedEventHandler StatusUpdated
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                StatusUpdatedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                StatusUpdatedEvent -= value;
            }
        }

        private StatusUpdatedEventHandler StatusUpdatedEvent;

        /// <summary>
        /// Requests the public-key endpoint and discards both the response and any error, so it
        /// reports nothing to the caller.
        /// </summary>
        void SSLConnectionCheck()
        {
            try
            {
                TusClient.TusHTTPClient c = new TusClient.TusHTTPClient();
                TusClient.TusHTTPRequest _serverkeyrequest = new TusClient.TusHTTPRequest($"{ServerURL}/api/publickey");
                _serverkeyrequest.Method = "GET";
                TusClient.TusHTTPResponse _serverkeyresponse = c.PerformRequest(_serverkeyrequest);
            }
            catch (Exception ex)
            {

            }
        }
        /// <summary>
        /// newFile is the file to back up. baseFile may be null, and otherwise must be a file the
        /// server may already hold as a delta source.
        /// </summary>
        public void Run(string newFile, string baseFile)
        {
            // AbortWithError throws, so a missing ID ends Run with an exception and an Aborted
            // state.
            if (string.IsNullOrEmpty(ClientID))
            {
                AbortWithError("ClientID required");
                return;
            }
            if (string.IsNullOrEmpty(ServerUID)) {
                AbortWithError("ServerUID required");
                return;
            }
            SetState(States.Running, "Starting");

            Update("Secure Connection Check");

            Update("Checking if server already has file");
            // Hashes newFile locally and asks the server by hash. An identical file already stored
            // ends the run as Complete without fetching a key.
            if (ServerHasFile(newFile) == true)
            {
                // no need to go further here,  we are already done.
                SetState(States.Complete, "Server already has the file");
                return;
            }

            Update("Getting Encryption Key");
            ServerPublicKey sk;
            try
            {
                TusClient.TusHTTPClient c = new TusClient.TusHTTPClient();

                System.Runtime.Serialization.Json.DataContractJsonSerializer f = new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(ServerPublicKey));
                TusClient.TusHTTPRequest _serverkeyrequest = new TusClient.TusHTTPRequest($"{ServerURL}/api/publickey");
                _serverkeyrequest.Method = "GET";
                TusClient.TusHTTPResponse _serverkeyresponse = c.PerformRequest(_serverkeyrequest);
                // The response body is parsed as JSON. A body with success false aborts with the
                // server's own message.
                sk = (ServerPublicKey)f.ReadObject(new MemoryStream(_serverkeyresponse.ResponseBytes));
                if (!sk.success)
                {
                    AbortWithError(sk.message);
                    return;
                }
            }
            catch (Exception ex)
            {
                AbortWithError(ex.Message);
                return;
            }
            Update("Detecting Delta or Full upload");
            // A delta is chosen only when the server holds the base file's exact hash, because the
            // patch can only be applied to those bytes.
            if ((baseFile != null) && (ServerHasFile(baseFile) == true))
            {
                // Delta Upload
                UploadDelta(baseFile, newFile, sk);
            } else
            {
                // Full Upload,  means sending the whole file.
                UploadFull(newFile, sk);
            }

        }

        /// <summary>
        /// Returns true when the lookup succeeds, false on HTTP 404, and aborts on any other
        /// failure or on a reply with success false.
        /// </summary>
        public bool ServerHasFileByHash(string filehash)
        {
            bool result = false;
            try
            {
                TusClient.TusHTTPClient c = new TusClient.TusHTTPClient();

                System.Runtime.Serialization.Json.DataContractJsonSerializer f = new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(ServerPublicKey));
                // The hash is placed directly in the path, so it must be a URL-safe string such as
                // the hex output used by ServerHasFile.
                TusClient.TusHTTPRequest _serverkeyrequest = new TusClient.TusHTTPRequest($"{ServerURL}/backup/fileidbyhash/{filehash}");
                _serverkeyrequest.Method = "GET";
                TusClient.TusHTTPResponse _serverkeyresponse = c.PerformRequest(_serverkeyrequest);
                ServerPublicKey sk = (ServerPublicKey)f.ReadObject(new MemoryStream(_serverkeyresponse.ResponseBytes));
                if (sk.success == false)
                {
                    AbortWithError(sk.message);
                    return false;
                }
                result = true;
            }
            catch (TusClient.TusException tex)
            {
                // Here 404 is the normal "not stored" answer. Every other HTTP error stops the
                // backup.
                if (tex.statuscode == HttpStatusCode.NotFound)
                {
                    // 404, not error
                    result = false;
                } else
                {
                    AbortWithError(tex.Message);
                    result = false;
                }
            }
            catch (Exception ex)
            {
                AbortWithError(ex.Message);
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Reads the whole file to hash it, so the cost grows with file size and is paid again for
        /// each call.
        /// </summary>
        public bool ServerHasFile(string fn)
        {

            // We need to determine the hash of the file we are about to backup.
            string filehash = AppCore.Utils.SHA256File(fn);
            return ServerHasFileByHash(filehash);
        }

        /// <summary>
        /// Sends ur.fi to ur.fileURL, resuming if the server already knows that upload. On success
        /// it marks the run Complete, which also runs CleanupNow.
        /// </summary>
        void UploadFileTus(ValvaNixBackupClient.UploadRequest ur)
        {

            Update("Uploading");

            // Configure the client
            TusClient.TusClient client = new TusClient.TusClient();

            // Check to see if the upload already exists
            TusClient.TusHTTPResponse response = client.Head(ur.fileURL);
            // An OK or NoContent answer to HEAD means the upload resource exists, so the upload
            // resumes there. Any other answer creates the resource with the metadata.
            if (response.StatusCode == HttpStatusCode.OK | response.StatusCode == HttpStatusCode.NoContent)
            {
            }
            else
            {
                //does not exist, so create it
                ur.fileURL = client.Create(ur.fileURL, ur.fi, ur.MetaData);
            }

            // Report progress and cancel the upload when requested
            client.Uploading += new TusClient.TusClient.UploadingEvent((long bytesTransferred, long bytesTotal) => {
                // Each chunk report updates the shared Status and raises the event, which gives
                // listeners live byte counts.
                string message = $"Uploading - {HumanizeBytes(bytesTransferred)} of {HumanizeBytes(bytesTotal)}";
                CurrentStatus.ProgressMax = bytesTotal;
                CurrentStatus.ProgressValue = bytesTransferred;
                CurrentStatus.BytesTransferred = bytesTotal;
                Update(message);
                // Cancel is requested from inside the progress callback, so it stops the upload
                // only after the next reported chunk.
                if (cts.IsCancellationRequested)
                    client.Cancel();
            });

            try
            {
                client.Upload(ur.fileURL, ur.fi);
                Update("Uploaded");
                SetState(ValvaNixBackupClient.States.Complete, "Done");
            }
            catch (Exception ex)
            {
                // Only the exact TusException type uses FullMessage. Any other exception,
                // including subclasses, reports ex.Message.
                if (ex.GetType() == typeof(TusClient.TusException))
                {
                    TusClient.TusException texp = (TusClient.TusException)ex;
                    AbortWithError(texp.FullMessage);
                }
                else
                {
                    AbortWithError(ex.Message);
                }

            }

        }

        /// <summary>
        /// Builds an xdelta3 patch from baseFile to newFile, encrypts the patch and uploads it. The
        /// server receives both hashes so it can rebuild newFile.
        /// </summary>
        bool UploadDelta(string baseFile, string newFile, ServerPublicKey serverkey)
        {

            Update("Calculating changes");
            // Compute delta

            FileInfo fi = My.MyProject.Computer.FileSystem.GetFileInfo(newFile);
            // The patch is written beside newFile under a fresh name. If xdelta3 fails,
            // CreatePatch throws without going through AbortWithError.
            string PatchFile = CreatePatch(baseFile, newFile);
            EncryptFileResult efr = EncryptFile(PatchFile, serverkey);


            Update("Building Payload");
            FileInfo filetouploadinfo = My.MyProject.Computer.FileSystem.GetFileInfo(efr.encryptedFN);
            // hash and fsize describe the plain new file, while uploadhash describes the encrypted
            // patch that is actually sent.
            string fileHash = AppCore.Utils.SHA256File(newFile);



            Dictionary<string, string> metaData = new Dictionary<string, string>();
            metaData["encryptionkeys"] = efr.EncryptedPayload;
            metaData["custid"] = ClientID;
            metaData["serveruid"] = ServerUID;
            metaData["isdelta"] = Convert.ToString(AppCore.Utils.Bool2Int(true));
            metaData["hash"] = fileHash;
            // Tells the server which stored file the patch applies to. It must match the hash that
            // Run just confirmed on the server.
            metaData["deltaonhash"] = AppCore.Utils.SHA256File(baseFile);

            metaData["fsize"] = Convert.ToString(fi.Length);
            metaData["filename"] = fi.Name;
            metaData["uploadhash"] = efr.hash;
            // The encrypted file's hash names the upload URL, so re-sending identical encrypted
            // bytes reaches the same tus resource and resumes.
            string fileURL = $"{ServerURL}/backup/upload/{efr.hash}";

            ValvaNixBackupClient.UploadRequest ur = new ValvaNixBackupClient.UploadRequest();
            ur.fileURL = fileURL;
            ur.fi = filetouploadinfo;
            ur.MetaData = metaData;

            UploadFileTus(ur);

            // These deletes run only when UploadFileTus returns normally. The patch file is not in
            // filestodelete, so CleanupNow does not remove it.
            try
            {
                My.MyProject.Computer.FileSystem.DeleteFile(PatchFile);

            }
            catch (Exception ex) { };
            try
            {
                My.MyProject.Computer.FileSystem.DeleteFile(efr.encryptedFN);

            }
            catch (Exception ex) { };

            return true;

        }
        

        /// <summary>
        /// Same request and parsing as the key fetch in Run. Any failure goes through
        /// AbortWithError, which throws.
        /// </summary>
        ServerPublicKey GetServerPublicKey()
        {

            try
            {
                TusClient.TusHTTPClient c = new TusClient.TusHTTPClient();

                System.Runtime.Serialization.Json.DataContractJsonSerializer f = new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(ServerPublicKey));
                TusClient.TusHTTPRequest _serverkeyrequest = new TusClient.TusHTTPRequest($"{ServerURL}/api/publickey");
                _serverkeyrequest.Method = "GET";
                TusClient.TusHTTPResponse _serverkeyresponse = c.PerformRequest(_serverkeyrequest);
                ServerPublicKey sk = (ServerPublicKey)f.ReadObject(new MemoryStream(_serverkeyresponse.ResponseBytes));
                if (sk.success == false)
                {
                    AbortWithError(sk.message);
                    return null;
                }
                return sk;
            }
            catch (Exception ex)
            {
                AbortWithError(ex.Message);
                return null;
            }
        }

        public void GoEncryptFile(string fn)
        {

            // If the key fetch fails, AbortWithError throws before EncryptFile is reached. The result is
            // written next to the input file as fn + "-enc.json".
            ServerPublicKey pk = GetServerPublicKey();
            EncryptFileResult r = EncryptFile(fn, pk);
            // The JSON written holds the encrypted file path, the sealed key and IV payload, and
            // the hash of the encrypted file.
            System.Runtime.Serialization.Json.DataContractJsonSerializer f = new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(EncryptFileResult));

            using (FileStream stream = new FileStream(fn + "-enc.json", FileMode.Create))
            {
                f.WriteObject(stream, r);
            }

        }
        /// <summary>
        /// Writes sourceFile + ".AES" as gzip-compressed data encrypted with a fresh AES-256-CBC
        /// key and IV. It returns that path, the RSA-sealed key and IV, and the SHA-256 of the
        /// encrypted file.
        /// </summary>
        EncryptFileResult EncryptFile(string sourceFile, ServerPublicKey serverkey)
        {
            UInt64 currentpos = 0;
            const string encfileextension = ".AES";
            string encryptedFile = sourceFile + encfileextension;

            Update("Encrypting and Compressing");

            // The PEM text is unwrapped to DER bytes and then read as an RSA public key. A
            // malformed key fails here, before any file is written.
            System.Security.Cryptography.RSACryptoServiceProvider pk = DecodeX509PublicKey(DecodeOpenSSLPublicKey(serverkey.public_key));
            System.Security.Cryptography.Aes _AES;

            // Falls back to the managed AES implementation when the platform-backed provider
            // cannot be created.
            try
            {
                _AES = new System.Security.Cryptography.AesCryptoServiceProvider();
            }
            catch (Exception ex)
            {

                _AES = new System.Security.Cryptography.AesManaged();
            };
            _AES.KeySize = 256;
            _AES.Padding = System.Security.Cryptography.PaddingMode.PKCS7;

            _AES.Mode = System.Security.Cryptography.CipherMode.CBC;
            // A new random key and IV for every call, so encrypting the same file twice gives
            // different bytes and a different upload hash.
            _AES.GenerateIV();
            _AES.GenerateKey();
            // 1 MiB chunks. The read buffer is one byte larger, so each read can return up to
            // 1,048,577 bytes.
            int bufferSize = 1024 * 1024;

            // make a buffer
            byte[] bytes = new byte[bufferSize + 1];
            // Streams are stacked as gzip over AES over the output file. Closing them innermost
            // first flushes the gzip trailer and then the final padded cipher block, so the using
            // order matters.
            using (FileStream writeStream = new FileStream(encryptedFile, FileMode.Create, FileAccess.Write, FileShare.None, bufferSize))
            {
                using (System.Security.Cryptography.CryptoStream cStream = new System.Security.Cryptography.CryptoStream(writeStream, _AES.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write))
                {
                    // at this point we have our crytpor,  so now lets create our deflater on top of it,  so that as things are compressed,  they are written to our cryptor.

                    using (System.IO.Compression.GZipStream dStream = new System.IO.Compression.GZipStream(cStream, System.IO.Compression.CompressionMode.Compress))
                    {
                        using (FileStream readStream = new FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read, bufferSize))
                        {
                            // at this point we have a stream of bytes that have been compressed,  We are going to read them all into the crypt stream.
                            int bytesRead = readStream.Read(bytes, 0, bytes.Length);

                            CurrentStatus.ProgressMax = readStream.Length;

                            while (bytesRead > 0)
                            {
                                currentpos += (UInt64)bytesRead;
                                dStream.Write(bytes, 0, bytesRead);
                                CurrentStatus.ProgressValue = (long)currentpos;

                                Update($"Encrypting and Compressing - {HumanizeBytes((long)currentpos)} of {HumanizeBytes(readStream.Length)}");
                                bytesRead = readStream.Read(bytes, 0, bytes.Length);
                            }
                        }
                        // These bytes go straight to the cipher stream and bypass compression, so
                        // they land among the compressed data before the gzip stream is closed.
                        if (TESTING_CORRUPT_COMPRESS) {
                            // corrupt the file by adding 0,1,3 to the stream.
                            // if the end user then tries to backup up the file again,  the server shoudl 
                            // know that the file is corrupted and block
                            cStream.WriteByte(0);
                            cStream.WriteByte(1);
                            cStream.WriteByte(3);
                        }
                    }
                }
            }

            // Now that the files are donw,  lets corrupt the file for testing
            if (TESTING_CORRUPT_ENCRYPTED)
            {
                // corrupt the file by adding 0,1,3 to the stream.
                // if the end user then tries to backup up the file again,  the server shoudl 
                // know that the file is corrupted and block
                using (FileStream writeStream = new FileStream(encryptedFile, FileMode.Create, FileAccess.Write, FileShare.None, bufferSize))
                {
                    //seert to the end of the file
                    writeStream.Seek(10, SeekOrigin.End);
                    //append
                    writeStream.WriteByte(0);
                    writeStream.WriteByte(1);
                    writeStream.WriteByte(3);

                }
            }

            // write the IV + Key encrypted files
            byte[] keybytes = pk.Encrypt(_AES.Key, true);
            // The third argument, true, selects OAEP padding. The server must use OAEP with the
            // matching private key to recover the AES key and IV.
            byte[] ivbytes = pk.Encrypt(_AES.IV, true);

            // Format is base64(key) + "." + base64(iv). Base64 never contains a dot, so the server
            // can split on it.
            string EncryptedPayload = Convert.ToBase64String(keybytes) + "." + Convert.ToBase64String(ivbytes);

            EncryptFileResult o = new EncryptFileResult();
            o.encryptedFN = encryptedFile;
            o.EncryptedPayload = EncryptedPayload;

            // The hash is taken after all writes, so it also covers any test corruption bytes.
            o.hash = AppCore.Utils.SHA256File(encryptedFile);
            // Registered for CleanupNow, so the encrypted file is removed when the run ends as
            // Complete or Aborted.
            filestodelete.Add(encryptedFile);
            return o;

        }

        /// <summary>
        /// Same payload as UploadDelta, but the whole encrypted file is sent and deltaonhash is
        /// "0".
        /// </summary>
        bool UploadFull(string newFile, ServerPublicKey serverkey) {

            

            FileInfo fi = My.MyProject.Computer.FileSystem.GetFileInfo(newFile);
            EncryptFileResult efr = EncryptFile(newFile, serverkey);


            Update("Building Payload");
            FileInfo filetouploadinfo = My.MyProject.Computer.FileSystem.GetFileInfo(efr.encryptedFN);
            string fileHash = AppCore.Utils.SHA256File(newFile);
            
            Dictionary<string, string> metaData = new Dictionary<string, string>();
            metaData["encryptionkeys"] = efr.EncryptedPayload;
            metaData["custid"] = ClientID;
            metaData["serveruid"] = ServerUID;
            metaData["isdelta"] = Convert.ToString(AppCore.Utils.Bool2Int(false));
            metaData["hash"] = fileHash;
            // "0" stands in the base-hash field because a full upload has no delta source.
            metaData["deltaonhash"] = "0";
            
            metaData["fsize"] = Convert.ToString(fi.Length);
            metaData["filename"] = fi.Name;
            metaData["uploadhash"] = efr.hash;
            string fileURL = $"{ServerURL}/backup/upload/{efr.hash}";

            ValvaNixBackupClient.UploadRequest ur = new ValvaNixBackupClient.UploadRequest();
            ur.fileURL = fileURL;
            ur.fi = filetouploadinfo;
            ur.MetaData = metaData;

            // A successful upload has already deleted the encrypted file through SetState's
            // cleanup. The delete below therefore tolerates a file that is already gone.
            UploadFileTus(ur);

            try
            {
                My.MyProject.Computer.FileSystem.DeleteFile(efr.encryptedFN);

            }
            catch (Exception ex) { };

            return true;

        }
        /// <summary>
        /// Uses binary units with two decimals and the current culture's number format. For
        /// example, 1536 gives "1.50 Kb" and 3145728 gives "3.00 Mb".
        /// </summary>
        public string HumanizeBytes(long bytes)
        {
            decimal value = new decimal(bytes);
            // Values of 1 GiB and above still print in Mb, such as "2,048.00 Mb".
            if (value < 1024)
            {
                return String.Format("{0:n2} b", value);
            }
            else
            if (value < 1024 * 1024)
            {
                value = Decimal.Divide(value, 1024);
                return String.Format("{0:n2} Kb", value);
            }
            else
            {
                value = Decimal.Divide(value, 1024);
                value = Decimal.Divide(value, 1024);
                return String.Format("{0:n2} Mb", value);
            }
        }


        /// <summary>
        /// Accepts only PEM text framed by the public-key BEGIN and END lines. It returns null when
        /// the framing is missing or the body is not valid base64.
        /// </summary>
        byte[] DecodeOpenSSLPublicKey(string instr)
        {
            string key = instr.Trim();
            if (!key.StartsWith("-----BEGIN PUBLIC KEY-----"))
                return null;
            if (!key.EndsWith("-----END PUBLIC KEY-----"))
                return null;

            System.Text.StringBuilder sb = new System.Text.StringBuilder(key);
            sb.Replace("-----BEGIN PUBLIC KEY-----", "");
            sb.Replace("-----END PUBLIC KEY-----", "");

            string base64encoded = sb.ToString().Trim();

            try
            {
                // Convert.FromBase64String ignores whitespace, so line breaks inside the PEM body
                // do not need to be removed.
                return System.Convert.FromBase64String(base64encoded);
            }
            catch (FormatException ex)
            {
                return null;
            }

        }
        /// <summary>
        /// Walks the DER encoding of a public key by hand and builds an RSA provider from its
        /// modulus and exponent. It returns null on any unexpected tag or read error.
        /// </summary>
        System.Security.Cryptography.RSACryptoServiceProvider DecodeX509PublicKey(byte[] x509key)
        {

            // Expected bytes of the algorithm block. They must match exactly, byte for byte.
            byte[] SeqOID = { 0x30, 0x0D, 0x06, 0x09, 0x2A, 0x86, 0x48, 0x86, 0xF7, 0x0D, 0x01, 0x01, 0x01, 0x05, 0x00 };

            System.Security.Cryptography.RSACryptoServiceProvider rsa;
            byte[] SeqOIDseq = new byte[15];

            using (MemoryStream mem = new MemoryStream(x509key))
            {
                using (BinaryReader bin = new BinaryReader(mem))
                {  //wrap Memory Stream with BinaryReader for easy reading

                    byte bt = 0;
                    ushort twobytes = 0;

                    try
                    {
                        // In DER, a length byte of 0x81 means one length byte follows and 0x82
                        // means two. Those length bytes are skipped, since only the tags are
                        // checked here.
                        twobytes = bin.ReadUInt16();
                        if (twobytes == 0x8130)
                            bin.ReadByte();
                        //data read as little endian order (actual data order for Sequence is 30 81)
                        else if (twobytes == 0x8230)
                            bin.ReadInt16();
                        else

                            return null;
                        // ReadBytes returns fewer bytes at the end of the stream, and the length
                        // check in CompareBytearrays then rejects the key.
                        SeqOIDseq = bin.ReadBytes(15);
                        if (!CompareBytearrays(SeqOIDseq, SeqOID))
                            return null;
                        twobytes = bin.ReadUInt16();
                        if (twobytes == 0x8103)
                            bin.ReadByte();
                        //data read as little endian order (actual data order for Bit String is 03 81)
                        else if (twobytes == 0x8203)
                            bin.ReadInt16();
                        else

                            return null;
                        // The bit string's first content byte counts unused bits and must be zero
                        // for key data.
                        bt = bin.ReadByte();
                        if (bt != 0x00)
                            return null;

                        //expect null byte next
                        twobytes = bin.ReadUInt16();
                        if (twobytes == 0x8130)
                            bin.ReadByte();
                        //data read as little endian order (actual data order for Sequence is 30 81)
                        else if (twobytes == 0x8230)
                            bin.ReadInt16();
                        else

                            return null;
                        // The modulus length is read next. With short form it has one byte, and
                        // with 0x82 it has two bytes, high byte first.
                        twobytes = bin.ReadUInt16();
                        byte lowbyte = 0x00;
                        byte highbyte = 0x00;

                        if (twobytes == 0x8102) //data read as little endian order (actual data order for Integer is 02 81)
                            lowbyte = bin.ReadByte();
                        // read next bytes which is bytes in modulus
                        else if (twobytes == 0x8202)
                        {

                            highbyte = bin.ReadByte();
                            //advance 2 bytes
                            lowbyte = bin.ReadByte();
                        }

                        else

                            return null;
                        // The length bytes are rebuilt in little-endian order. For example, bytes
                        // 02 82 01 01 give highbyte 1 and lowbyte 1, so modsize is 257.
                        byte[] modint = new byte[4] { lowbyte, highbyte, 0x00, 0x00 };
                        //reverse byte order since asn.1 key uses big endian order
                        int modsize = BitConverter.ToInt32(modint, 0);

                        // The first modulus byte is peeked and the stream is stepped back, so the
                        // byte is consumed only if it is the sign padding.
                        byte firstbyte = bin.ReadByte();
                        bin.BaseStream.Seek(-1, SeekOrigin.Current);

                        // DER adds a leading zero when the top bit is set. Dropping it turns 257
                        // into the 256 bytes that RSAParameters expects.
                        if (firstbyte == 0x00)
                        {
                            //if first byte (highest order) of modulus is zero, don't include it
                            bin.ReadByte(); //skip this null byte
                            modsize -= 1;   //reduce modulus buffer size by 1

                        }
                        byte[] modulus = bin.ReadBytes(modsize);

                        // The exponent length is taken from a single byte, so only short-form
                        // lengths (up to 127 bytes) are read correctly.
                        if (bin.ReadByte() != 0x02) //expect an Integer for the exponent data
                            return null;
                        int expbytes = bin.ReadByte();    // should only need one byte for actual exponent data (for all useful values)
                        byte[] exponent = bin.ReadBytes(expbytes);
                        // The provider holds only public parameters, so it can encrypt but not
                        // decrypt.
                        rsa = new System.Security.Cryptography.RSACryptoServiceProvider();
                        System.Security.Cryptography.RSAParameters RSAKeyInfo = new System.Security.Cryptography.RSAParameters
                        {
                            Modulus = modulus,
                            Exponent = exponent
                        };

                        rsa.ImportParameters(RSAKeyInfo);
                        return rsa;
                    }
                    catch (Exception ex)
                    {
                        return null;
                    }

                }
            }
        }
        /// <summary>
        /// Returns true only for arrays of equal length whose bytes match at every position.
        /// </summary>
        bool CompareBytearrays(byte[] a, byte[] b)
        {

            if (a.Length != b.Length)

                return false;

            int i = 0;

            foreach (byte c in a)
            {

                if (c != b[i])

                    return false;
                i += 1;

            }

            return true;

        }

        /// <summary>
        /// Runs xdelta3x86.exe from the application directory to encode newFile against baseFile.
        /// The patch is a uniquely named .vcdiff file in newFile's directory, and its path is
        /// returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining | System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)]
        public static string CreatePatch(string baseFile, string newFile)
        {

            System.IO.FileInfo fi_base = My.MyProject.Computer.FileSystem.GetFileInfo(baseFile);
            System.IO.FileInfo fi_new = My.MyProject.Computer.FileSystem.GetFileInfo(newFile);
            // Initialize a new instance of the Process class.
            string patchfilename =  My.MyProject.Computer.FileSystem.CombinePath(fi_new.DirectoryName, $"{AppCore.Utils.UUID()}.vcdiff");
            // -f lets the tool overwrite an existing output file, and -s names the source the
            // patch is computed against.
            System.Diagnostics.Process p = new System.Diagnostics.Process();

            // Set the file name or path of the program to run.
            string sPath = System.IO.Path.Combine(My.MyProject.Application.Info.DirectoryPath, "xdelta3x86.exe");
            p.StartInfo.FileName = sPath;

            // Set the arguments for the delta tool.
            p.StartInfo.Arguments = System.String.Format("-f -s \"{0}\" \"{1}\" \"{2}\"", EscapeArgument(baseFile), EscapeArgument(newFile), EscapeArgument(patchfilename));

            // Standard error is redirected so its text can be placed in the exception when the
            // tool fails.
            p.StartInfo.CreateNoWindow = true;
            p.StartInfo.ErrorDialog = true;
            p.StartInfo.RedirectStandardOutput = true;
            p.StartInfo.RedirectStandardError = true;
            p.StartInfo.UseShellExecute = false;
            p.Start();
            p.WaitForExit();
            // A nonzero exit becomes an exception carrying the tool's error output. That exception
            // is not routed through AbortWithError, so the state is left as it was.
            if (p.ExitCode != 0)
            {
                string _error = p.StandardError.ReadToEnd();
                throw new Exception("Delta Creation Failed\r\n" + _error);
            }
            return patchfilename;


        }
        /// <summary>
        /// Decodes patchFile against baseFile with xdelta3 (-d) to write newFile. It throws with
        /// the tool's error output on a nonzero exit.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining | System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)]
        public static string ApplyPatch(string baseFile, string patchFile, string newFile)
        {

            System.IO.FileInfo fi_base = My.MyProject.Computer.FileSystem.GetFileInfo(baseFile);

            // Initialize a new instance of the Process class.
            System.Diagnostics.Process p = new System.Diagnostics.Process();

            // Set the file name or path of the program to run.
            string sPath = System.IO.Path.Combine(My.MyProject.Application.Info.DirectoryPath, "xdelta3x86.exe");
            p.StartInfo.FileName = sPath;

            // Set the arguments for the delta tool.
            p.StartInfo.Arguments = System.String.Format("-d -f  -s \"{0}\" \"{1}\" \"{2}\"", EscapeArgument(baseFile), EscapeArgument(patchFile), EscapeArgument(newFile));

            p.StartInfo.CreateNoWindow = true;
            p.StartInfo.ErrorDialog = true;
            p.StartInfo.RedirectStandardOutput = true;
            p.StartInfo.RedirectStandardError = true;
            p.StartInfo.UseShellExecute = false;
            p.Start();
            p.WaitForExit();
            // Any nonzero exit is treated as failure, whatever the tool's own exit codes mean.
            if (p.ExitCode != 0)
            {
                string _error = p.StandardError.ReadToEnd();
                throw new Exception("Delta Patch Failed\r\n" + _error);
            }
            // Returns the patch path, not the path of the rebuilt file.
            return patchFile;

        }

        // Escapes a value for use inside a double-quoted command line argument.
        static string EscapeArgument(string value)
        {
            // A null value is returned unchanged, and String.Format then puts nothing between the
            // quotes.
            if (value == null)
                return value;
            // Backslashes right before a quote are doubled and the quote is escaped. For example,
            // a\"b becomes a\\\"b, which Windows argument parsing reads back as a\"b.
            string escaped = System.Text.RegularExpressions.Regex.Replace(value, "(\\\\*)\"", "$1$1\\\"");
            // Trailing backslashes are doubled so they do not escape the closing quote the caller
            // adds. For example, C:\dir\ becomes C:\dir\\.
            return System.Text.RegularExpressions.Regex.Replace(escaped, "(\\\\+)$", "$1$1");
        }

    }

    // 003 (VB) reads the status message as Status, a name C# cannot give a member of class Status.
    public static class StatusExtensions
    {
        /// <summary>
        /// Returns the same text as Message.
        /// </summary>
        public static string Status(this ValvaNixBackupClient.Status s) { return s.Message; }
    }
}
