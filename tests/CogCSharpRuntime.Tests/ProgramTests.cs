using System.IO;
using System.Net;
using System.Net.Sockets;
using CogCSharpRuntime;
using CogControlProgramNamespace;
using RobotSim;
using Xunit;

namespace CogCSharpRuntime.Tests
{
    public class ProgramTests : IClassFixture<SimFixture>
    {
        private SimFixture _sim;

        public ProgramTests(SimFixture sim) { _sim = sim; }

        [Fact]
        public void Exec_ConnectsThenLoopsUntilExitConditionThenCleansUp()
        {
            using (TestBot bot = new TestBot(_sim.Project))
            {
                bot.Exec();
                Assert.Equal(new[] { "GetDevices", "Loop", "Loop", "Loop", "CleanUp" }, bot.Log);
            }
            using (CommunicatorControl sim = new CommunicatorControl())
            {
                Assert.True(sim.isSimRunning());
                Assert.True(sim.isSimStarted());
                Assert.True(sim.isProjectLoaded(_sim.Project));
            }
        }

        [Fact]
        public void MotorCommands_ReachTheMotorControls()
        {
            using (TestBot bot = new TestBot(_sim.Project))
            {
                bot.Setup();
                bot.OnFwd(NXTControlProgram.OUT_A, 150);
                Assert.Equal(160f, TestBot.Read(bot.Motor(0)));
                Assert.Equal(160, bot.MotorTachoCount(NXTControlProgram.OUT_A));

                bot.OnFwdSync(NXTControlProgram.OUT_AB, 50, 20);
                Assert.Equal(80f, TestBot.Read(bot.Motor(0)));
                Assert.Equal(48f, TestBot.Read(bot.Motor(1)));

                bot.Off(NXTControlProgram.OUT_AB);
                Assert.Equal(0f, TestBot.Read(bot.Motor(0)));
                Assert.Equal(0, bot.MotorTachoCount(NXTControlProgram.OUT_B));

                bot.RotateMotorEx(NXTControlProgram.OUT_A, 100, 90, 0, true, true);
                Assert.Equal(160f, TestBot.Read(bot.Motor(0)));
                Assert.Equal(0f, TestBot.Read(bot.Angle(0)));

                // motor C has a UD2: a reverse turn goes to the UD2 speed as a positive rpm
                bot.RotateMotor(NXTControlProgram.OUT_C, -50, 45);
                Assert.Equal(80f, TestBot.Read(bot.UD2(2)));
                Assert.Equal(0f, TestBot.Read(bot.Motor(2)));
                Assert.Equal(0f, TestBot.Read(bot.Angle(2)));
            }
        }

        [Fact]
        public void Sensors_AreSetUpAndRead()
        {
            using (TestBot bot = new TestBot(_sim.Project))
            {
                bot.Setup();
                bot.SetSensorTouch(NXTControlProgram.S1);
                Assert.Equal(NXTControlProgram.SENSOR_TYPE_TOUCH, bot.GetInput(NXTControlProgram.S1, NXTControlProgram.TypeField));
                Assert.Equal(NXTControlProgram.SENSOR_MODE_BOOL, bot.GetInput(NXTControlProgram.S1, NXTControlProgram.InputModeField));
                Assert.False(bot.SensorBoolean(NXTControlProgram.S1));
                bot.SensorControl(0).setValue(1);
                Assert.True(bot.SensorBoolean(NXTControlProgram.S1));
                Assert.Equal(100u, bot.Sensor(NXTControlProgram.S1));
                Assert.Equal(1023u, bot.GetInput(NXTControlProgram.S1, NXTControlProgram.RawValueField));

                bot.SetSensorLight(NXTControlProgram.S2);
                bot.SensorControl(1).setValue(0.25f);
                Assert.Equal(25u, bot.Sensor(NXTControlProgram.S2));
                Assert.Equal(255u, bot.GetInput(NXTControlProgram.S2, NXTControlProgram.NormalizedValueField));
                Assert.False(bot.SensorBoolean(NXTControlProgram.S2));     // not a touch sensor

                bot.SetSensorUltrasonic(NXTControlProgram.S3);
                bot.SensorControl(2).setValue(0.5f);
                Assert.Equal(50u, bot.SensorUS(NXTControlProgram.S3));
                bot.SensorControl(2).setValue(4f);
                Assert.Equal(255u, bot.SensorUS(NXTControlProgram.S3));    // capped

                Assert.Equal(0u, bot.Sensor(NXTControlProgram.S4));        // no sensor type set
            }
        }

        [Fact]
        public void QueryValue_DecodesTextColourAndFloatArrays()
        {
            using (TestBot bot = new TestBot(_sim.Project))
            {
                bot.Setup();
                string config;
                Assert.True(bot.Comm.getDeviceByName(bot.Comm.Name).getControlByName("Config").queryValue<string>(out config, NXTControlProgram.DEFAULT_TIMEOUT));
                Assert.Equal("MotorA,MotorB,MotorC,Touch1,Light2,Sonar3,Colour4", config);

                Control colour = bot.Comm.getDeviceByName("Colour4").getControlByName("Colour");
                Assert.Null(bot.Comm.getDeviceByName("Colour4").getControlByName("Speed"));
                colour.setValue(0.5f);
                Colour c;
                Assert.True(colour.queryValue<Colour>(out c, NXTControlProgram.DEFAULT_TIMEOUT));
                Assert.Equal(new[] { 0.5f, 0.5f, 0.5f, 1f }, new[] { c.R, c.G, c.B, c.A });
                float[] floats;
                Assert.True(colour.queryValue<float[]>(out floats, NXTControlProgram.DEFAULT_TIMEOUT));
                Assert.Equal(new[] { 0.5f, 0.5f, 0.5f, 1f }, floats);

                // a negative float reads as a failed query
                bot.OnRev(NXTControlProgram.OUT_A, 50);
                float speed;
                Assert.False(bot.Motor(0).queryValue<float>(out speed, NXTControlProgram.DEFAULT_TIMEOUT));
            }
        }
    }

    public class CommunicatorControlTests
    {
        private static int FreePort()
        {
            TcpListener l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        [Fact]
        public void Commands_DriveTheSimulator()
        {
            int port = FreePort();
            SimControlServer server = new SimControlServer(port);
            server.Start();
            string project = Path.GetTempFileName();
            using (CommunicatorControl sim = new CommunicatorControl("127.0.0.1", port))
            {
                Assert.True(sim.isSimRunning());
                Assert.False(sim.isSimStarted());
                Assert.False(sim.isProjectLoaded());
                sim.TellPort(5758);
                Assert.True(sim.LoadProject(project));
                Assert.Equal(project, sim.GetCurrentProjectPath());
                Assert.False(sim.isProjectLoaded(project));     // loaded, not yet playing
                sim.PlayRobotSim();
                Assert.True(sim.isSimStarted());
                Assert.True(sim.isProjectLoaded(project));

                Assert.False(sim.LoadProject(project + ".missing"));
                Assert.True(sim.isProjectLoaded(project));
            }
            server.Stop();
            File.Delete(project);
        }

        [Fact]
        public void WithoutSimulator_NothingIsSent()
        {
            using (CommunicatorControl sim = new CommunicatorControl("127.0.0.1", FreePort()))
            {
                Assert.False(sim.isSimRunning());
                Assert.False(sim.LoadProject("x"));
                Assert.Null(sim.GetCurrentProjectPath());
            }
        }
    }
}
