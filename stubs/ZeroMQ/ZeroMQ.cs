// Stand-in for the clrzmq 3.x ZeroMQ API (ZmqContext, ZmqSocket, SocketType), outside code not to be had here.
// Sockets are NetMQ sockets: PUB is a NetMQ PublisherSocket, SUB a SubscriberSocket. Strings go over the wire as
// single frames in the encoding the caller names.
using System;
using System.Collections.Generic;
using System.Text;
using NetMQ;
using NetMQ.Sockets;

namespace ZeroMQ
{
    public enum SocketType
    {
        PUB,
        SUB
    }

    public class ZmqContext : IDisposable
    {
        private readonly List<ZmqSocket> sockets = new List<ZmqSocket>();

        private ZmqContext() { }

        public static ZmqContext Create() => new ZmqContext();

        public ZmqSocket CreateSocket(SocketType socketType)
        {
            NetMQSocket socket;
            switch (socketType)
            {
                case SocketType.PUB: socket = new PublisherSocket(); break;
                case SocketType.SUB: socket = new SubscriberSocket(); break;
                default: throw new ArgumentOutOfRangeException(nameof(socketType));
            }
            var zs = new ZmqSocket(socket);
            lock (sockets) sockets.Add(zs);
            return zs;
        }

        /// <summary>Closes every socket this context made that is still open.</summary>
        public void Dispose()
        {
            lock (sockets)
            {
                foreach (var s in sockets) s.Dispose();
                sockets.Clear();
            }
        }
    }

    public class ZmqSocket : IDisposable
    {
        private readonly NetMQSocket socket;
        private bool disposed;

        internal ZmqSocket(NetMQSocket socket)
        {
            this.socket = socket;
        }

        public void Bind(string endpoint) => socket.Bind(endpoint);

        public void Connect(string endpoint) => socket.Connect(endpoint);

        public void Subscribe(byte[] prefix) => ((SubscriberSocket)socket).Subscribe(prefix);

        public void SendMore(string message, Encoding encoding) => socket.SendMoreFrame(encoding.GetBytes(message));

        public void Send(string message, Encoding encoding) => socket.SendFrame(encoding.GetBytes(message));

        /// <summary>Waits for the next frame.</summary>
        public string Receive(Encoding encoding) => encoding.GetString(socket.ReceiveFrameBytes());

        /// <summary>Returns Nothing when no frame came within the timeout.</summary>
        public string Receive(Encoding encoding, TimeSpan timeout) =>
            socket.TryReceiveFrameBytes(timeout, out var bytes) ? encoding.GetString(bytes) : null;

        public void Dispose()
        {
            if (disposed) return;
            disposed = true;
            socket.Dispose();
        }
    }
}
