using System;
using System.Diagnostics;
using System.Net; // For IPAddress and IPEndPoint
using System.Net.Sockets; // For TcpClient
using System.Text;
using System.IO;
using Microsoft.Win32;

public class CommunicatorControl : IDisposable
{
    private TcpClient _client;
    private Stream _stream;
    private bool _isConnected;
    private String _projectPath = "";
    public String ProjectPath
    {
        set
        {
            _projectPath = value;
        }
        get
        {
            return _projectPath;
        }
    }
    public bool isConnected
    {
        get
        {
            return _isConnected;
        }
    }

    public CommunicatorControl() : this("127.0.0.1", 5757)
    {

    }
    public CommunicatorControl(String ipAddr, int port)
    {
        IPAddress address = IPAddress.Parse(ipAddr);
        IPEndPoint endPoint = new IPEndPoint(address, port);

        _client = new TcpClient();
        try {
            _client.Connect(endPoint);
            _stream = _client.GetStream();
            // A receive that waits longer than 5000 ms throws, and Receive turns that into an
            // empty reply and a disconnected state.
            _client.Client.ReceiveTimeout = 5000;

        } catch (System.Exception)
        {
            // On a failed connect, _stream stays null and _isConnected stays false.
            _isConnected = false;
        }
    }

    private void Send(String msg)
    {
        try
        {
            // A new writer is made for each message, with AutoFlush so the text goes out
            // immediately.
            var writer = new StreamWriter(_stream);
            writer.AutoFlush = true;
            writer.Write(msg);
        }
        catch (Exception)
        {
            _isConnected = false;
        }
    }
    private String Receive()
    {
        try
        {
            byte[] buffer = new byte[4096];

            int bytesRead = _client.Client.Receive(buffer);
            // Zero bytes read means the peer closed the connection.
            if (bytesRead == 0) {
                _isConnected = false; //Timeout / disconnection most likely. 
                return "";
            }
            return Encoding.UTF8.GetString(buffer, 0, bytesRead);
        }
        catch (Exception)
        {
            _isConnected = false;
            return "";
        }


    }
    public String GetCurrentProjectPath()
    {
        if (isConnected)
        {
            Send("PROJPATH");
            var resp = Receive();
            
            return resp;
        }
        return null;
    }
    public static void RunRobotSim() {
        // Reads the install path from a machine-wide registry key and appends robotSim.exe
        // directly, so the stored Path must already end with a directory separator. Nothing is
        // started if the key is absent.
        RegistryKey regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Selnovia Robotics\RobotSim");
        if (regKey != null)
        {
            Process p = new Process();
            ProcessStartInfo startInfo = new ProcessStartInfo();
            startInfo.UseShellExecute = false;
            startInfo.FileName = regKey.GetValue("Path") + "robotSim.exe";
            startInfo.Arguments = "-popupwindow";
            startInfo.RedirectStandardOutput = true;
            p.StartInfo = startInfo;
            p.Start();
            p.BeginOutputReadLine();
        }
    }

    public Boolean LoadProject() {
        return LoadProject(_projectPath);
    }
    public Boolean LoadProject(String path)
    {
        if (isConnected)
        {
            Console.WriteLine("Loading project: " + path);
            Send("LOAD:" + path);

            var resp = Receive();
            
            // Only the exact replies "1" and "0" are recognised; anything else, including the
            // empty reply after a failure, returns false with no message.
            if (resp == "1")
            {
                return true;
            }
            else if (resp == "0")
            {
                Console.WriteLine("Failed to load project, path does not exist: \"" + path + "\"");
            }
        }
        return false;
    }

    public void PlayRobotSim() {
        if (isConnected)
        {
            Send("PLAY");
            // The reply is read and discarded so that it is not picked up by the next command's
            // Receive.
            var resp = Receive();
        }
    }
    public Boolean isSimRunning()
    {
        if (_client.Connected)
        {
            Send("STATUS");

            var resp = Receive();
            // Needs at least four reply characters and reads the fourth; a shorter reply leaves
            // _isConnected unchanged.
            if (resp.Length > 3)
            {
                if (resp[3] == '1')
                {
                    _isConnected = true;
                }
                else
                {
                    _isConnected = false;
                }
            }
        }
        else
        {
            _isConnected = false;
        }
        return _isConnected;
    }
    public Boolean isSimStarted() {
        bool ret = false;
        if (isConnected)
        {
            Send("STATUS");

            var resp = Receive();
            // Reads only the first character of the STATUS reply.
            if (resp.Length > 0)
            {
                if (resp[0] == '1')
                {
                    ret = true;
                }
            }
        }
        return ret;
    }

    public bool isProjectLoaded(String projPath) {
        // Sends two commands in turn and compares the reported path by exact string equality.
        return isProjectLoaded() && projPath == GetProjectPath();
    }
    public bool isProjectLoaded()
    {
        bool ret = false;
        if (isConnected)
        {
            Send("PROJ_STAT");

            var resp = Receive();
            // Needs at least three characters, with both the first and the third being '1'.
            if (resp.Length > 2)
            {
                if (resp[0] == '1' && resp[2] == '1')
                {
                    ret = true;
                }
            }
        }
        return ret;
    }
    public String GetProjectPath()
    {
        // Returns an empty string when not connected, whereas GetCurrentProjectPath returns null.
        String projpath = "";
        if (isConnected)
        {
            Send("PROJPATH");

            projpath = Receive();
            

        }
        return projpath;
    }

    public void TellPort(int port)
    {
        if (isConnected)
        {
            Send("PORT:" + port);

            var resp = Receive();
        }
    }
    public void Close()
    {
        try
        {
            // A zero-second linger makes Close reset the connection rather than shut it down
            // gracefully. ObjectDisposedException is ignored, so calling Close twice has no
            // further effect.
            _client.Client.LingerState = new LingerOption(enable: true, seconds: 0);
            _client.Client.Close();
        }
        catch (ObjectDisposedException)
        {

        }
        _isConnected = false;
    }
    public void Dispose()
    {
        Close();
    }
}
