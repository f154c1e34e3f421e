using System;
using System.IO;
using System.Text;
using System.Threading;

namespace Com {
    /// <summary>
    /// Request and reply over one serial port: Send writes a command and collects the device's answer.
    /// </summary>
    public class SerialPort {
        private System.IO.Ports.SerialPort port;
        private readonly object sync = new object();
        /// <summary>Longest wait for a reply, in milliseconds.</summary>
        private const int ReplyTimeout = 3000;
        /// <summary>Silence after which a reply of unknown length counts as complete, in milliseconds.</summary>
        private const int QuietTime = 200;

        public string PortName { get; set; }

        public bool IsOpen {
            get { return port != null && port.IsOpen; }
        }

        public bool Open(string portName) {
            Close();
            PortName = portName;
            try {
                port = new System.IO.Ports.SerialPort(portName, 115200);
                port.Open();
                return true;
            } catch (Exception) {
                port = null;
                return false;
            }
        }

        public void Close() {
            if (port != null) {
                if (port.IsOpen) {
                    port.Close();
                }
                port = null;
            }
        }

        /// <summary>
        /// Writes bytes, or text when bytes is null, and returns what came until the line went quiet.
        /// </summary>
        public byte[] Send(byte[] bytes, string text) {
            return Send(bytes, text, 0);
        }

        /// <summary>
        /// Writes bytes, or text when bytes is null, and returns the reply: with a length, until that many
        /// bytes came or the timeout passed; with length 0, until the line went quiet. Empty when nothing came.
        /// </summary>
        public byte[] Send(byte[] bytes, string text, int length) {
            lock (sync) {
                System.IO.Ports.SerialPort p = port;
                if (p == null || !p.IsOpen) {
                    return new byte[0];
                }
                p.DiscardInBuffer();
                byte[] request = bytes ?? Encoding.ASCII.GetBytes(text);
                p.Write(request, 0, request.Length);
                MemoryStream reply = new MemoryStream();
                int start = Environment.TickCount;
                int last = start;
                while (Environment.TickCount - start < ReplyTimeout) {
                    int available = p.BytesToRead;
                    if (available > 0) {
                        byte[] buffer = new byte[available];
                        int read = p.Read(buffer, 0, available);
                        reply.Write(buffer, 0, read);
                        last = Environment.TickCount;
                        if (length > 0 && reply.Length >= length) {
                            break;
                        }
                    }
                    else if (length == 0 && reply.Length > 0 && Environment.TickCount - last >= QuietTime) {
                        break;
                    }
                    else {
                        Thread.Sleep(10);
                    }
                }
                return reply.ToArray();
            }
        }
    }
}
