using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace CogCSharpRuntime
{
    /// <summary>
    /// Class representing the link to the Cog runtime: holds the devices of the simulated robot
    /// </summary>
    public class Communicator : IDisposable
    {
        private IntPtr _mobject;
        private Dictionary<string, Device> _devices;
        private string _name;
        private int _localPort;
        private String _projectPath = "";

        // private native func to create the native communicator
        [DllImport("CogRuntime", EntryPoint = "createCommunicator")]
        private static extern IntPtr createCommunicator([MarshalAs(UnmanagedType.LPStr)] string localIP, int localPort,
            [MarshalAs(UnmanagedType.LPStr)] string remoteIP, int remotePort, ulong timeOutMS);

        // private native func to (re)connect to the robot
        [DllImport("CogRuntime", EntryPoint = "tryReconnect")]
        [return: MarshalAs(UnmanagedType.I1)]
        private static extern bool tryReconnect(IntPtr comm, ulong timeOutMS);

        // private native func telling whether the robot is reachable
        [DllImport("CogRuntime", EntryPoint = "isAvailable")]
        [return: MarshalAs(UnmanagedType.I1)]
        private static extern bool isAvailable(IntPtr comm);

        // private native func used to get the robot's own device name
        [DllImport("CogRuntime", EntryPoint = "getCommunicatorName")]
        private static extern void getCommunicatorName(IntPtr comm, [MarshalAs(UnmanagedType.LPStr)] StringBuilder name);

        // private native func to get number of devices
        [DllImport("CogRuntime", EntryPoint = "getDeviceCount")]
        private static extern int getDeviceCount(IntPtr comm);

        // private native call to get native objects for the devices
        [DllImport("CogRuntime", EntryPoint = "getDevices")]
        private static extern void getDevices(IntPtr comm, [Out] IntPtr devs);

        // private native func to dispose native structure
        [DllImport("CogRuntime", EntryPoint = "deleteCommunicator")]
        private static extern void deleteCommunicator(IntPtr comm);

        // constructor - makes the native communicator
        public Communicator(string localIP, int localPort, string remoteIP, int remotePort, ulong timeoutMS)
        {
            _mobject = createCommunicator(localIP, localPort, remoteIP, remotePort, timeoutMS);
            _localPort = localPort;
            _devices = new Dictionary<string, Device>();

            StringBuilder sb = new StringBuilder(512);
            getCommunicatorName(_mobject, sb);
            _name = sb.ToString();
        }

        // name of the robot's own device
        public string Name
        {
            get { return _name; }
        }

        // simulator project to load on connecting
        public String ProjectPath
        {
            set { _projectPath = value; }
            get { return _projectPath; }
        }

        // reach the simulator (tell it our port, load the project, play), then connect to the robot
        public void TryReconnect(int timeoutMS)
        {
            using (CommunicatorControl sim = new CommunicatorControl())
            {
                if (sim.isSimRunning())
                {
                    sim.TellPort(_localPort);
                    if (!sim.isProjectLoaded(_projectPath))
                    {
                        sim.LoadProject(_projectPath);
                    }
                    sim.PlayRobotSim();
                }
                else
                {
                    Console.WriteLine("Simulator not reachable, trying to start it");
                    CommunicatorControl.RunRobotSim();
                }
            }
            if (tryReconnect(_mobject, (ulong)timeoutMS))
            {
                LoadDevices();
            }
        }

        public bool isAvailable()
        {
            return _mobject != IntPtr.Zero && isAvailable(_mobject);
        }

        // get device names
        public string[] GetDeviceNames()
        {
            string[] Arr = new string[_devices.Keys.Count];
            _devices.Keys.CopyTo(Arr, 0);
            return Arr;
        }

        // get device by name, asking the runtime again when it is not known yet
        public Device getDeviceByName(string name)
        {
            Device dev;
            if (!_devices.TryGetValue(name, out dev) && isAvailable())
            {
                LoadDevices();
                _devices.TryGetValue(name, out dev);
            }
            return dev;
        }

        // create my managed device objects
        private void LoadDevices()
        {
            int N = getDeviceCount(_mobject);
            IntPtr[] mp_devs = new IntPtr[N];
            GCHandle gch_mp_devs = GCHandle.Alloc(mp_devs, GCHandleType.Pinned);
            getDevices(_mobject, gch_mp_devs.AddrOfPinnedObject());
            gch_mp_devs.Free();

            for (int n = 0; n < N; ++n)
            {
                if (mp_devs[n] != IntPtr.Zero)
                {
                    Device dev = new Device(mp_devs[n], this);
                    if (!_devices.ContainsKey(dev.Name))
                    {
                        _devices[dev.Name] = dev;
                    }
                }
            }
        }

        // dispose - clear my things
        public void Dispose()
        {
            foreach (Device dev in _devices.Values)
            {
                dev.Dispose();
            }
            _devices.Clear();
            if (_mobject != IntPtr.Zero)
            {
                deleteCommunicator(_mobject);
                _mobject = IntPtr.Zero;
            }
        }
    }
}
