// Stand-in for the robot simulator's control port: a TCP server on 127.0.0.1 (port from the
// command line, 5757 by default as CommunicatorControl's) answering STATUS, PROJ_STAT, PROJPATH,
// LOAD:<path>, PLAY and PORT:<n> from its own state. It simulates nothing else.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace RobotSim
{
    public class SimControlServer
    {
        private TcpListener _listener;
        private readonly object _lock = new object();
        private string _project = "";
        private bool _playing;
        private int _clientPort;

        public SimControlServer(int port)
        {
            _listener = new TcpListener(IPAddress.Loopback, port);
        }

        public void Start()
        {
            _listener.Start();
            new Thread(AcceptLoop) { IsBackground = true }.Start();
        }

        public void Stop()
        {
            _listener.Stop();
        }

        private void AcceptLoop()
        {
            try
            {
                while (true)
                {
                    TcpClient client = _listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Serve(TcpClient client)
        {
            byte[] buffer = new byte[4096];
            try
            {
                using (client)
                {
                    Socket s = client.Client;
                    int n;
                    while ((n = s.Receive(buffer)) > 0)
                    {
                        string cmd = Encoding.UTF8.GetString(buffer, 0, n).Trim();
                        string answer = Answer(cmd);
                        Console.WriteLine("sim: " + cmd + " -> " + answer);
                        s.Send(Encoding.UTF8.GetBytes(answer));
                    }
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        // STATUS: "<playing>, <up>"; PROJ_STAT: "<loaded>,<playing>"; PROJPATH: the path or "0"
        private string Answer(string cmd)
        {
            lock (_lock)
            {
                bool loaded = _project.Length > 0;
                if (cmd == "STATUS")
                    return (_playing ? "1" : "0") + ", 1";
                if (cmd == "PROJ_STAT")
                    return (loaded ? "1" : "0") + "," + (_playing ? "1" : "0");
                if (cmd == "PROJPATH")
                    return loaded ? _project : "0";
                if (cmd == "PLAY")
                {
                    _playing = loaded;
                    return _playing ? "1" : "0";
                }
                if (cmd.StartsWith("LOAD:"))
                {
                    string path = cmd.Substring(5);
                    if (!File.Exists(path))
                        return "0";
                    _project = path;
                    _playing = false;
                    return "1";
                }
                if (cmd.StartsWith("PORT:") && int.TryParse(cmd.Substring(5), out _clientPort))
                    return "1";
                return "0";
            }
        }

        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 5757;
            SimControlServer server = new SimControlServer(port);
            server.Start();
            Console.WriteLine("Simulator control port stand-in listening on 127.0.0.1:" + port);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
