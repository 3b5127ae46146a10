using System;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace DalvaNix
{
    /// <summary>
    /// Sends one command to the TORRELIO server and returns its reply. Each call opens its own TCP
    /// connection to Global.ServerLocation at Global.CommandPort, read at the time of the call, so the
    /// timer thread and the window can send at the same time. Request and reply are each a 4-byte
    /// little-endian length followed by UTF-8 text; the request text is "code|field|field…".
    /// </summary>
    class ServerCommunications
    {
        public string SendCommandToServer(string cmd, string deviceId = "", string deviceCommand = "", string logType = "", string priority = "", string deviceCommandType = "", string message = "", string location = "", string verifyStr = "")
        {
            string[] fields = { cmd, deviceId, deviceCommand, logType, priority, deviceCommandType, message, location, verifyStr };

            // Trailing empty fields are not sent, so "506|SQL|Table" arrives as the caller wrote it.
            int count = fields.Length;
            while (count > 1 && string.IsNullOrEmpty(fields[count - 1]))
            {
                count--;
            }
            byte[] body = Encoding.UTF8.GetBytes(string.Join("|", fields, 0, count));

            using (TcpClient client = new TcpClient())
            {
                client.Connect(Global.ServerLocation, Global.CommandPort);
                NetworkStream stream = client.GetStream();
                stream.Write(BitConverter.GetBytes(body.Length), 0, 4);
                stream.Write(body, 0, body.Length);

                int length = BitConverter.ToInt32(ReadBytes(stream, 4), 0);
                return Encoding.UTF8.GetString(ReadBytes(stream, length));
            }
        }

        private static byte[] ReadBytes(NetworkStream stream, int length)
        {
            byte[] buffer = new byte[length];
            int received = 0;
            while (received < length)
            {
                int read = stream.Read(buffer, received, length - received);
                if (read == 0)
                {
                    throw new IOException("The server closed the connection before the reply was complete.");
                }
                received += read;
            }
            return buffer;
        }
    }
}
