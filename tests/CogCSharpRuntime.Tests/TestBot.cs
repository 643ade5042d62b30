using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using CogCSharpRuntime;
using CogControlProgramNamespace;
using RobotSim;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CogCSharpRuntime.Tests
{
    /// <summary>A control program that logs its cycle and opens its controls to the tests.</summary>
    public class TestBot : NXTControlProgram
    {
        public List<string> Log = new List<string>();
        public int Loops = 3;

        public TestBot(string projectPath)
        {
            _localIPAddress = "127.0.0.1";
            _localPort = 5758;
            _remoteIPAddress = "127.0.0.1";
            _remotePort = 5759;
            _simProjectPath = projectPath;
        }

        public override void GetDevices() { Log.Add("GetDevices"); }
        public override void ControlLoop() { Log.Add("Loop"); Loops--; }
        public override bool ExitCondition() { return Loops > 0; }
        public override void CleanUp() { Log.Add("CleanUp"); }

        public Control Motor(int i) { return _motors[i]; }
        public Control Angle(int i) { return _motorangles[i]; }
        public Control UD2(int i) { return _motorspeeds[i]; }
        public Control SensorControl(int i) { return _sensors[i]; }
        public Communicator Comm { get { return _comm; } }

        public static float Read(Control c)
        {
            float v;
            c.queryValue<float>(out v, DEFAULT_TIMEOUT);
            return v;
        }
    }

    /// <summary>The simulator's control port stand-in on CommunicatorControl's default port.</summary>
    public class SimFixture : IDisposable
    {
        public SimControlServer Server = new SimControlServer(5757);
        public string Project = Path.GetTempFileName();

        public SimFixture() { Server.Start(); }

        public void Dispose()
        {
            Server.Stop();
            File.Delete(Project);
        }
    }
}
