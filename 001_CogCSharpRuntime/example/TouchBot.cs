using System;
using System.IO;
using CogControlProgramNamespace;

namespace TouchBot
{
    /// <summary>
    /// Drives forward until the touch sensor is pressed (or 10 steps have passed), then turns motor C by 90 degrees.
    /// </summary>
    public class TouchBot : NXTControlProgram
    {
        private int _steps;

        public TouchBot(string projectPath)
        {
            _localIPAddress = "127.0.0.1";
            _localPort = 5758;
            _remoteIPAddress = "127.0.0.1";
            _remotePort = 5759;
            _simProjectPath = projectPath;
        }

        public override void GetDevices()
        {
            SetSensorTouch(S1);
            Console.WriteLine("Touch sensor on S1, driving A and B forward at 75%");
        }

        public override void ControlLoop()
        {
            OnFwd(OUT_AB, 75);
            Wait(MS_100);
            _steps++;
            Console.WriteLine("Step " + _steps + ": motor A at " + MotorTachoCount(OUT_A) + " rpm, touch " + Sensor(S1));
        }

        public override bool ExitCondition()
        {
            // keep looping while this holds
            return !SensorBoolean(S1) && _steps < 10;
        }

        public override void CleanUp()
        {
            Off(OUT_AB);
            Console.WriteLine("Stopped A and B; turning C by 90 degrees");
            RotateMotor(OUT_C, 50, 90);
            Console.WriteLine("Turn done");
        }

        public static void Main(string[] args)
        {
            string project = args.Length > 0 ? Path.GetFullPath(args[0]) : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TouchBot.simproj");
            using (TouchBot bot = new TouchBot(project))
            {
                bot.Exec();
            }
        }
    }
}
