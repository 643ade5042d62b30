/*
 * Gives robot control programs a set of motor and sensor calls for one device with three motors
 * and four sensor ports, and maps them onto runtime controls. Setup looks up the device named
 * after the communication object, reads its "Config" string and fills the motor and sensor control
 * arrays from the comma-separated device names in it. Motor calls turn a power percentage into an
 * rpm value, write it to the stored controls and remember it in _rpm. Sensor setup calls only
 * record a type and mode per port, and sensor reads use that recorded type to choose how to query
 * and scale the stored control. Before Setup has filled the arrays every control slot is null, so
 * motor calls do nothing and sensor reads return their defaults.
 */
using System;
using System.Threading;
using CogCSharpRuntime;

namespace CogControlProgramNamespace
{
	public abstract class NXTControlProgram : CogControlProgram
	{

		/// <summary>
		/// Passed as the timeout argument to every queryValue call in this class.
		/// </summary>
		public const int DEFAULT_TIMEOUT = 500;

		/// <summary>
		/// These port values are an enumeration of combinations, not bit flags: OUT_A | OUT_C is
		/// 0x02, which is OUT_C, while the A-and-C pair is its own value 0x04; DecodePortConstant
		/// turns each value into per-motor flags.
		/// </summary>
		public const byte OUT_A = 0x00;
		public const byte OUT_B = 0x01;
		public const byte OUT_C = 0x02;
		public const byte OUT_AB = 0x03;
		public const byte OUT_AC = 0x04;
		public const byte OUT_BC = 0x05;
		public const byte OUT_ABC = 0x06;

		/// <summary>
		/// Sensor port values index directly into the four-element sensor arrays, and every range
		/// check in this class compares against S1 and S4.
		/// </summary>
		public const byte S1 = 0x00;
		public const byte S2 = 0x01;
		public const byte S3 = 0x02;
		public const byte S4 = 0x03;

		/// <summary>
		/// Mode values use only the upper three bits of the byte and become the low byte of the
		/// combined SENSOR_ configuration constants.
		/// </summary>
		public const byte SENSOR_MODE_RAW = 0x00;
		public const byte SENSOR_MODE_BOOL = 0x20;
		public const byte SENSOR_MODE_EDGE = 0x40;
		public const byte SENSOR_MODE_PULSE = 0x60;
		public const byte SENSOR_MODE_PERCENT = 0x80;
		public const byte SENSOR_MODE_CELSIUS = 0xA0;
		public const byte SENSOR_MODE_FAHRENHEIT = 0xC0;
		public const byte SENSOR_MODE_ROTATION = 0xE0;

		public const byte SENSOR_TYPE_NONE = 0x00;
		public const byte SENSOR_TYPE_TOUCH = 0x01;
		public const byte SENSOR_TYPE_TEMPERATURE = 0x02;
		public const byte SENSOR_TYPE_LIGHT = 0x03;
		public const byte SENSOR_TYPE_ROTATION = 0x04;
		public const byte SENSOR_TYPE_LIGHT_ACTIVE = 0x05;
		public const byte SENSOR_TYPE_LIGHT_INACTIVE = 0x06;
		public const byte SENSOR_TYPE_SOUND_DB = 0x07;
		public const byte SENSOR_TYPE_SOUND_DBA = 0x08;
		public const byte SENSOR_TYPE_CUSTOM = 0x09;
		public const byte SENSOR_TYPE_LOWSPEED = 0x0A;
		public const byte SENSOR_TYPE_LOWSPEED_9V = 0x0B;
		public const byte SENSOR_TYPE_HIGHSPEED = 0x0C;
		public const byte SENSOR_TYPE_COLORFULL = 0x0D;
		public const byte SENSOR_TYPE_COLORRED = 0x0E;
		public const byte SENSOR_TYPE_COLORGREEN = 0x0F;
		public const byte SENSOR_TYPE_COLORBLUE = 0x10;
		public const byte SENSOR_TYPE_COLORNONE = 0x11;

		/// <summary>
		/// Each configuration packs the sensor type into the high byte and the mode into the low
		/// byte, for example SENSOR_TOUCH = (0x01 &lt;&lt; 8) | 0x20 = 0x0120; SetSensor splits it
		/// back into type 0x01 and mode 0x20.
		/// </summary>
		public const ushort SENSOR_TOUCH                 = (SENSOR_TYPE_TOUCH << 8)          | SENSOR_MODE_BOOL;
		public const ushort SENSOR_LIGHT                 = (SENSOR_TYPE_LIGHT << 8)          | SENSOR_MODE_PERCENT;
		public const ushort SENSOR_ROTATION              = (SENSOR_TYPE_ROTATION << 8)       | SENSOR_MODE_ROTATION;
		public const ushort SENSOR_CELSIUS               = (SENSOR_TYPE_TEMPERATURE << 8)    | SENSOR_MODE_CELSIUS;
		public const ushort SENSOR_FAHRENHEIT            = (SENSOR_TYPE_TEMPERATURE << 8)    | SENSOR_MODE_FAHRENHEIT;
		public const ushort SENSOR_PULSE                 = (SENSOR_TYPE_TOUCH << 8)          | SENSOR_MODE_PULSE;
		public const ushort SENSOR_EDGE                  = (SENSOR_TYPE_TOUCH << 8)          | SENSOR_MODE_EDGE;
		public const ushort SENSOR_NXTLIGHT              = (SENSOR_TYPE_LIGHT_ACTIVE << 8)   | SENSOR_MODE_PERCENT;
		public const ushort SENSOR_SOUND                 = (SENSOR_TYPE_SOUND_DB << 8)       | SENSOR_MODE_PERCENT;
		public const ushort SENSOR_LOWSPEED_9V           = (SENSOR_TYPE_LOWSPEED_9V << 8)    | SENSOR_MODE_RAW;
		public const ushort SENSOR_LOWSPEED              = (SENSOR_TYPE_LOWSPEED << 8)       | SENSOR_MODE_RAW;
		public const ushort SENSOR_COLORFULL             = (SENSOR_TYPE_COLORFULL << 8)      | SENSOR_MODE_RAW;
		public const ushort SENSOR_COLORRED              = (SENSOR_TYPE_COLORRED << 8)       | SENSOR_MODE_PERCENT;
		public const ushort SENSOR_COLORGREEN            = (SENSOR_TYPE_COLORGREEN << 8)     | SENSOR_MODE_PERCENT;
		public const ushort SENSOR_COLORBLUE             = (SENSOR_TYPE_COLORBLUE << 8)      | SENSOR_MODE_PERCENT;
		public const ushort SENSOR_COLORNONE             = (SENSOR_TYPE_COLORNONE << 8)      | SENSOR_MODE_PERCENT;

		/// <summary>
		/// Field selectors for GetInput and SetInput; SetInput acts only on the type and mode
		/// selectors.
		/// </summary>
		public const byte TypeField = 0x00;
		public const byte InputModeField = 0x01;
		public const byte RawValueField = 0x02;
		public const byte NormalizedValueField = 0x03;
		public const byte ScaledValueField = 0x04;
		public const byte InvalidDataField = 0x05;

		public const ushort DRAW_OPT_NORMAL = 0x0000;
		public const ushort DRAW_OPT_CLEAR_WHOLE_SCREEN = 0x0001;
		public const ushort DRAW_OPT_CLEAR_EXCEPT_STATUS_SCREEN = 0x0002;
		public const ushort DRAW_OPT_CLEAR_PIXELS = 0x0004;
		public const ushort DRAW_OPT_CLEAR = 0x0004;
		public const ushort DRAW_OPT_INVERT = 0x0004;
		public const ushort DRAW_OPT_LOGICAL_COPY = 0x0000;
		public const ushort DRAW_OPT_LOGICAL_AND = 0x0008;
		public const ushort DRAW_OPT_LOGICAL_OR = 0x0010;
		public const ushort DRAW_OPT_LOGICAL_XOR = 0x0018;
		public const ushort DRAW_OPT_FILL_SHAPE = 0x0020;
		public const ushort DRAW_OPT_CLEAR_SCREEN_MODES = 0x0003;
		public const ushort DRAW_OPT_LOGICAL_OPERATIONS = 0x0018;
		public const ushort DRAW_OPT_POLYGON_POLYLINE = 0x0400;

		/// <summary>
		/// Durations in milliseconds for Wait; the largest, MIN_1 at 60000, still fits in a ushort.
		/// </summary>
		public const ushort MS_1 = 1;
		public const ushort MS_2 = 2;
		public const ushort MS_3 = 3;
		public const ushort MS_4 = 4;
		public const ushort MS_5 = 5;
		public const ushort MS_6 = 6;
		public const ushort MS_7 = 7;
		public const ushort MS_8 = 8;
		public const ushort MS_9 = 9;
		public const ushort MS_10 = 10;
		public const ushort MS_20 = 20;
		public const ushort MS_30 = 30;
		public const ushort MS_40 = 40;
		public const ushort MS_50 = 50;
		public const ushort MS_60 = 60;
		public const ushort MS_70 = 70;
		public const ushort MS_80 = 80;
		public const ushort MS_90 = 90;
		public const ushort MS_100 = 100;
		public const ushort MS_150 = 150;
		public const ushort MS_200 = 200;
		public const ushort MS_250 = 250;
		public const ushort MS_300 = 300;
		public const ushort MS_350 = 350;
		public const ushort MS_400 = 400;
		public const ushort MS_450 = 450;
		public const ushort MS_500 = 500;
		public const ushort MS_600 = 600;
		public const ushort MS_700 = 700;
		public const ushort MS_800 = 800;
		public const ushort MS_900 = 900;
		public const ushort SEC_1 = 1000;
		public const ushort SEC_2 = 2000;
		public const ushort SEC_3 = 3000;
		public const ushort SEC_4 = 4000;
		public const ushort SEC_5 = 5000;
		public const ushort SEC_6 = 6000;
		public const ushort SEC_7 = 7000;
		public const ushort SEC_8 = 8000;
		public const ushort SEC_9 = 9000;
		public const ushort SEC_10 = 10000;
		public const ushort SEC_15 = 15000;
		public const ushort SEC_20 = 20000;
		public const ushort SEC_30 = 30000;
		public const ushort MIN_1 = 60000;

		/// <summary>
		/// Rpm at full power: a power percentage p becomes 160 * p / 100, so power 50 gives 80 rpm
		/// and power -30 gives -48 rpm.
		/// </summary>
		private const float MOTOR_MAX_RPM = 160.0f;


		/// <summary>
		/// One control per sensor port. It stays null when the slot is "NC", the device is not
		/// found or the device has no controls, and the read methods treat null as no reading.
		/// </summary>
		protected Control[] _sensors = new Control[4];
		/// <summary>
		/// Type and mode are bookkeeping only: SetSensor* and SetInput write them, ParseNXTString
		/// resets them, and the read methods switch on the recorded type.
		/// </summary>
		protected byte[] _sensormodes = new byte[4];
		protected byte[] _sensortypes = new byte[4];
		/// <summary>
		/// Per motor, _motors holds the device's first control, which receives rpm. _motorangles
		/// holds the second control, which receives rotation targets. _motorspeeds holds the third
		/// control, and whether it is present decides which path RotateMotorByAngle takes.
		/// </summary>
		protected Control[] _motors = new Control[3];
		protected Control[] _motorangles = new Control[3];
		protected Control[] _motorspeeds = new Control[3];
		/// <summary>
		/// Last rpm written to each motor by this class, returned by MotorTachoCount and zeroed by
		/// Off.
		/// </summary>
		protected float[] _rpm = new float[3];



		/// <summary>
		/// Sealed, so subclasses cannot replace the device lookup. base.Setup runs first, and the
		/// lookup happens only if _comm is non-null after it.
		/// </summary>
		public sealed override void Setup ()
		{
			base.Setup ();
			if (_comm != null)
			{
				GetNXTInfo();
			}
		}


		private void GetNXTInfo()
		{
			string sensorinfo;
			
			// Polls repeatedly, with no delay or limit, until the runtime knows a device with the
			// communication object's name, so Setup does not return before that device appears.
			Device nxt = _comm.getDeviceByName(_comm.Name);
			while (nxt == null)
			{
				//We wait until the runtime has a handle on our NXT
				nxt = _comm.getDeviceByName(_comm.Name);
			}
			// If the Config query fails, ParseNXTString is not called, and the control arrays,
			// types, modes and rpm values keep whatever they held before.
			Control configC = nxt.getControlByName("Config");
			if (configC.queryValue<string>(out sensorinfo, DEFAULT_TIMEOUT))
				ParseNXTString(sensorinfo);
		}

		private void ParseNXTString (string info)
		{
 			Device dev;
			string[] controls = null;

			// A string such as "M1,M2,NC,T1,NC,NC,L1" gives seven entries: the first three name
			// motor devices and the next four name sensor devices for S1 to S4. RemoveEmptyEntries
			// drops empty items, so ",," shifts later names into earlier positions.
			string[] comp = info.Split(new string[] {","}, StringSplitOptions.RemoveEmptyEntries);
			// The reset happens before the length check, so even a rejected string clears every
			// recorded type, mode and rpm while leaving earlier control references in place.
			for (int i = 0; i < _sensormodes.Length; i++)
			{
				//Reset the port types and modes
				_sensormodes[i] = SENSOR_MODE_RAW;
				_sensortypes[i] = SENSOR_TYPE_NONE;
			}
			
			for (int i = 0; i < _rpm.Length; i++)
			{
				//Reset the remembered RPM values
				_rpm[i] = 0.0f;
			}
			
			// Fewer than seven entries leaves all control references unchanged. Entries after the
			// seventh are ignored.
			if (comp.Length < 7)
			{
				//Not enough devices for our liking, we need 3 motors and 4 sensors
				//Note: we do not use a generic NXT here unlike the british site version because
				//      CogTool is specifically desgned for the 3 motor and 4 sensor NXT
				return;
			}

			//parse the device names and get references for each of the controls
			for (int i = 0; i < 7; i++)
			{
				// "NC" is matched without regard to case, and an NC slot leaves that array element
				// as it was.
				if (!comp[i].Equals("NC", StringComparison.CurrentCultureIgnoreCase))
				{
					// If no device has this name, controls stays null, and every reference stored
					// for this slot below becomes null.
					dev = _comm.getDeviceByName(comp[i]);
					Control c = null;

					controls = null;
					if (dev != null)
					{
						controls = dev.getControlNames();
					}

					// Positions 0 to 2 are motors A to C. Controls are taken by their order on the
					// device: first drive, second angle, third speed. A device with fewer controls
					// stores null for the missing ones.
					if (i < 3)			//Get references to each of the motors
					{
						if (controls != null && controls.Length >= 1)
							c = dev.getControlByName(controls[0]);
						_motors[i] = c;
						// Cleared so that a missing later control stores null instead of reusing
						// the previous reference.
						c = null;
						if (controls != null && controls.Length >= 2)
							c = dev.getControlByName(controls[1]);
						_motorangles[i] = c;
						c = null;
						if (controls != null && controls.Length >= 3)
							c = dev.getControlByName(controls[2]);
						_motorspeeds[i] = c;
					}

					// Positions 3 to 6 map to sensor indices 0 to 3, and only the device's first
					// control is kept.
					if (i >= 3)			//Get references to each of the sensors
					{
						if (controls != null && controls.Length >= 1)
							c = dev.getControlByName(controls[0]);
						_sensors[i-3] = c;
					}
				}
			}
		}


		/// <summary>
		/// Decodes the port constant we get from the IO functions.
		/// </summary>
		private bool[] DecodePortConstant(byte port)
		{
			// A byte outside the seven OUT_ values leaves every flag false, so the calling method
			// touches no motor.
			bool[] ports = new bool[3] {false, false, false};
			
			switch (port)
			{
				case OUT_A:
					ports[0] = true;
					break;
				case OUT_B:
					ports[1] = true;
					break;
				case OUT_C:
					ports[2] = true;
					break;
				case OUT_AB:
					ports[0] = true;
					ports[1] = true;
					break;
				case OUT_AC:
					ports[0] = true;
					ports[2] = true;
					break;
				case OUT_BC:
					ports[1] = true;
					ports[2] = true;
					break;
				case OUT_ABC:
					ports[0] = true;
					ports[1] = true;
					ports[2] = true;
					break;
			}
			return ports;
		}

		/// <summary>
		/// Does nothing unless both the drive and angle controls exist. Without a speed control,
		/// the angle goes to the angle control and the signed rpm to the drive control. With one,
		/// the direction moves into the angle and the speed is written positive, for example rpm
		/// -80 and angle 90 become speed 80 and angle -90.
		/// </summary>
		private void RotateMotorByAngle(int id, float rpm, float angle)
		{
			if (_motors[id] != null && _motorangles[id] != null)
			{
				if (_motorspeeds[id] == null)
				{
					//no UD2 sensor, we have direct access to RPMs
					_motorangles[id].setValue(angle);
					_motors[id].setValue(rpm);
				} else {
					//we have a UD2, we need to shove a negative in the speed and the angle if RPM is negative
					if (rpm < 0)
					{
						rpm = -rpm;
						angle = -angle;
					}
					_motorangles[id].setValue(angle);
					_motorspeeds[id].setValue(rpm);
				}
			}
		}
		
		/// <summary>
		/// Clamps power to -100..100 before scaling, so 150 becomes 100 and gives 160 rpm. Only
		/// motors that are both selected and present get the value, and the same value is recorded
		/// in _rpm.
		/// </summary>
		public void OnFwd(byte port, int power)
		{
			bool[] ports = DecodePortConstant(port);
			if (power > 100)				//provide a sane power output limit
				power = 100;
			if (power < -100)
				power = -100;
			for (int i = 0; i < _motors.Length; i++)
			{
				if (ports[i] && _motors[i] != null)
				{
					_motors[i].setValue(NXTControlProgram.MOTOR_MAX_RPM * power / 100.0f);
					_rpm[i] = NXTControlProgram.MOTOR_MAX_RPM * power / 100.0f;		//Store the RPM for TachoCount
				}
			}
		}

		/// <summary>
		/// This variant and the other Reg, Ex and PID forward variants ignore their extra
		/// parameters and behave exactly like OnFwd.
		/// </summary>
		public void OnFwdRegPID(byte port, int power, byte regmode, byte p, byte i, byte d)
		{
			OnFwd(port, power);
		}
		
		public void OnFwdRegExPID(byte port, int power, byte regmode, byte reset, byte p, byte i, byte d)
		{
			OnFwd(port, power);
		}
		
		public void OnFwdEx(byte port, int power, byte reset)
		{
			OnFwd(port, power);
		}
		
		public void OnFwdReg(byte port, int power, byte regmode)
		{
			OnFwd(port, power);
		}
		
		public void OnFwdRegEx(byte port, int power, byte regmode, byte reset)
		{
			OnFwd(port, power);
		}
		
		/// <summary>
		/// The lowest-index selected motor is the steering motor. When turnpct &gt; 0, the steering
		/// motor gets the full rpm and each other selected motor gets rpm * (50 - turnpct) / 50.
		/// With power 100 and turnpct 25, that is 160 and 80. With turnpct 100 the second motor
		/// gets -160 and runs backwards. When turnpct &lt;= 0, the scaling applies to the steering
		/// motor instead, and turnpct 0 runs all selected motors at full rpm.
		/// </summary>
		public void OnFwdSync(byte port, int power, int turnpct)
		{
			bool[] ports = DecodePortConstant(port);
			if (power > 100)				//provide a sane power output limit
				power = 100;
			if (power < -100)
				power = -100;
			if (turnpct > 100)				//provide a sane turn ratio
				turnpct = 100;
			if (turnpct < -100)
				turnpct = -100;
			float rpm = NXTControlProgram.MOTOR_MAX_RPM * power / 100.0f;
			// Set once the first present, selected motor has been handled, so every later motor
			// takes the other branch.
			bool first = false;

			for (int i = 0; i < _motors.Length; i++)
			{
				if (ports[i] && _motors[i] != null)
				{
					if (first == false)
					{
						//first listed port is the steering port
						if (turnpct > 0)
						{
							_motors[i].setValue(rpm);
							_rpm[i] = rpm;
						} else {
							_motors[i].setValue(rpm * (50 + turnpct) / 50.0f);
							_rpm[i] = rpm * (50 + turnpct) / 50.0f;
						}
						first = true;
					} else {
						if (turnpct > 0)
						{
							_motors[i].setValue(rpm * (50 - turnpct) / 50.0f);
							_rpm[i] = rpm * (50 - turnpct) / 50.0f;
						} else {
							_motors[i].setValue(rpm);
							_rpm[i] = rpm;
						}
					}
				}
			}
		}

		public void OnFwdSyncPID(byte port, int power, int turnpct, byte p, byte i, byte d)
		{
			OnFwdSync(port, power, turnpct);
		}
		
		public void OnFwdSyncExPID(byte port, int power, int turnpct, byte reset, byte p, byte i, byte d)
		{
			OnFwdSync(port, power, turnpct);
		}
		
		/// <summary>
		/// The char power is widened to its int code before clamping, and reset is ignored.
		/// </summary>
		public void OnFwdSyncEx(byte port, char power, int turnpct, byte reset)
		{
			OnFwdSync(port, power, turnpct);
		}
	
		/// <summary>
		/// The sign is flipped before OnFwd clamps, so OnRev(port, 30) writes -48 rpm.
		/// </summary>
		public void OnRev(byte port, int power)
		{
			OnFwd(port, -power);
		}

		/// <summary>
		/// Like the forward variants, these reverse variants drop their extra parameters and call
		/// OnRev.
		/// </summary>
		public void OnRevRegPID(byte port, int power, byte regmode, byte p, byte i, byte d)
		{
			OnRev(port, power);
		}
		
		public void OnRevRegExPID(byte port, int power, byte regmode, byte reset, byte p, byte i, byte d)
		{
			OnRev(port, power);
		}
		
		public void OnRevEx(byte port, int power, byte reset)
		{
			OnRev(port, power);
		}
		
		public void OnRevReg(byte port, int power, byte regmode)
		{
			OnRev(port, power);
		}
		
		public void OnRevRegEx(byte port, int power, byte regmode, byte reset)
		{
			OnRev(port, power);
		}
		
		/// <summary>
		/// Only power is negated. The turn ratio keeps its sign, so the same motor remains the
		/// steering motor.
		/// </summary>
		public void OnRevSync(byte port, int power, int turnpct)
		{
			OnFwdSync(port, -power, turnpct);
		}
		
		public void OnRevSyncPID(byte port, int power, int turnpct, byte p, byte i, byte d)
		{
			OnRevSync(port, power, turnpct);
		}
		
		public void OnRevSyncExPID(byte port, int power, int turnpct, byte reset, byte p, byte i, byte d)
		{
			OnRevSync(port, power, turnpct);
		}
		
		public void OnRevSyncEx(byte port, char power, int turnpct, byte reset)
		{
			OnRevSync(port, power, turnpct);
		}

		/// <summary>
		/// Writes 0 rpm to each selected motor and records 0, then sleeps 10 ms on the calling
		/// thread even when no motor matched.
		/// </summary>
		public void Off(byte port)
		{
			bool[] ports = DecodePortConstant(port);
			//turn off the specified motors
			for (int i = 0; i < _motors.Length; i++)
			{
				if (ports[i] && _motors[i] != null)
				{
					_motors[i].setValue(0.0f);
					_rpm[i] = 0.0f;
				}
			}

			Wait(MS_10);			//wait for a slight period of time for all the motors to actually respond
		}
		
		/// <summary>
		/// OffEx, Coast and CoastEx all end in Off, so coasting also writes 0 rpm and waits 10 ms.
		/// </summary>
		public void OffEx(byte port, byte reset)
		{
			Off(port);
		}
		
		public void Coast(byte port)
		{
			Off(port);
		}
		
		public void CoastEx(byte port, byte reset)
		{
			Off(port);
		}
		
		/// <summary>
		/// Calls RotateMotorEx with a turn ratio of 0, which gives every selected motor the same
		/// rpm and angle.
		/// </summary>
		public void RotateMotor(byte port, int power, int angle)
		{
			RotateMotorEx(port, power, angle, 0, true, true);
		}
		
		public void RotateMotorPID(byte port, int power, int angle, byte p, byte i, byte d)
		{
			RotateMotor(port, power, angle);
		}
		
		/// <summary>
		/// Sends rotation targets to each selected motor that has both drive and angle controls,
		/// then blocks until every such motor's angle control reads 0. Steering uses the same
		/// turn-ratio rule as OnFwdSync, and both the rpm and the angle are scaled.
		/// </summary>
		public void RotateMotorEx(byte port, int power, int angle, int turnpct, bool sync, bool stop)
		{
			// An angle of 0 returns at once, with nothing sent and no waiting.
			if (angle == 0)
				return;			//invalid rotation, no point in rotating or waiting
			
			bool[] ports = DecodePortConstant(port);
			// A negative angle moves its sign into power: power 50 with angle -360 becomes power
			// -50 with angle 360, which gives -80 rpm before clamping.
			if (angle < 0)				//rotate in the right direction
			{
				power = -power;
				angle = -angle;
			}
			if (power > 100)				//provide a sane power output limit
				power = 100;
			if (power < -100)
				power = -100;
			float rpm = NXTControlProgram.MOTOR_MAX_RPM * power / 100.0f;
			bool first = false;
			float lastangle;

			for (int i = 0; i < _motors.Length; i++)
			{
				if (ports[i] && _motors[i] != null && _motorangles[i] != null)
				{
					if (first == false)
					{
						//first listed port is the steering port
						if (turnpct > 0)
						{
							RotateMotorByAngle(i, rpm, angle);
							_rpm[i] = rpm;
						} else {
							// With angle 360, power 50 and turnpct -25, the factor is 25/50, so
							// the steering motor gets angle 180 and rpm 40. At turnpct -75 the
							// factor is -0.5, so the angle becomes 180 after the sign is removed,
							// and the rpm of -40 carries the reverse direction.
							lastangle = angle * (50 + turnpct) / 50.0f;
							if (lastangle < 0)
								lastangle = -lastangle;
							RotateMotorByAngle(i, rpm * (50 + turnpct) / 50.0f, lastangle);
							_rpm[i] = rpm * (50 + turnpct) / 50.0f;
						}
						first = true;
					} else {
						if (turnpct > 0)
						{
							lastangle = angle * (50 - turnpct) / 50.0f;
							if (lastangle < 0)
								lastangle = -lastangle;
							RotateMotorByAngle(i, rpm * (50 - turnpct) / 50.0f, lastangle);
							_rpm[i] = rpm * (50 - turnpct) / 50.0f;
						} else {
							RotateMotorByAngle(i, rpm, angle);
							_rpm[i] = rpm;
						}
					}
				}
			}

			//wait until rotation complete
			float currangle;
			// Tracks which motors have finished. The explicit loop repeats the false values the
			// array already has.
			bool[] rotcomplete = new bool[_motors.Length];		//default initialized to false by default
			for (int i = 0; i < _motors.Length; i++)
			{
				rotcomplete[i] = false;
			}
			bool allcomplete = false;
			while (!allcomplete)
			{
				for (int i = 0; i < _motors.Length; i++)
				{
					if (rotcomplete[i] == false)
					{
						// A motor counts as finished only when its angle control reads exactly
						// 0.0. Selected motors without the needed controls, and motors that were
						// not selected, count as finished straight away. Polling has no delay and
						// no timeout.
						if (ports[i] && _motors[i] != null && _motorangles[i] != null)
						{
							//if not already completed rotation
							_motorangles[i].queryValue<float>(out currangle, DEFAULT_TIMEOUT);
							if (currangle == 0.0f)
								rotcomplete[i] = true;
						} else {
							//not being polled or doesn't have the angle control, that's complete by default
							rotcomplete[i] = true;
						}
					}
				}
				// Recomputed on every pass, so the outer loop ends only in a pass where all three
				// flags are true.
				allcomplete = true;
				for (int i = 0; i < _motors.Length; i++)
				{
					if (rotcomplete[i] == false)
						allcomplete = false;
				}
			}

		}
		
		public void RotateMotorExPID(byte port, int power, int angle, int turnpct, bool sync, bool stop, byte p, byte i, byte d)
		{
			RotateMotorEx(port, power, angle, turnpct, sync, stop);
		}

		/// <summary>
		/// Returns the last rpm recorded for the motor, truncated toward zero, so 48.0 gives 48 and
		/// -48.0 gives -48. A port above 2 returns 0, and a port whose drive control is null has
		/// its recorded rpm reset to 0.
		/// </summary>
		public long MotorTachoCount(byte port)
		{
			long retVal = 0;
			if (port >= 0 && port < 3)
			{
				if (_motors[port] != null)
				{
					retVal = (long)_rpm[port];
				} else {
					_rpm[port] = 0;
				}
			}
			return retVal;
		}
		
		/// <summary>
		/// A port outside S1..S4 is ignored, and nothing is sent to the device, only recorded.
		/// </summary>
		public void SetSensorType(byte port, byte type)
		{
			if (port >= S1 && port <= S4)
			{
				_sensortypes[port] = type;
			}
		}
		
		public void SetSensorMode(byte port, byte mode)
		{
			if (port >= S1 && port <= S4)
			{
				_sensormodes[port] = mode;
			}
		}
		
		public void ClearSensor(byte port)
		{
			//Noop, no way to clear a sensor.
		}
		
		public void ResetSensor(byte port)
		{
			//NoOp, there's no way to reset a sensor
		}

		/// <summary>
		/// Splits the packed configuration: 0x0380 (SENSOR_LIGHT) gives type 0x03 and mode 0x80,
		/// and each half is stored through the range-checked setters.
		/// </summary>
		public void SetSensor(byte port, ushort config)
		{
			byte type = (byte)(config >> 8);
			byte mode = (byte)config;
			SetSensorType(port, type);
			SetSensorMode(port, mode);
		}
		
		public void SetSensorTouch(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_TOUCH);
		}
		
		public void SetSensorLight(byte port)
		{
			SetSensorLight(port, true);
		}
		
		/// <summary>
		/// With bActive false, the type is replaced by SENSOR_TYPE_LIGHT_INACTIVE and the mode
		/// stays percent. The raw, normalized and scaled reads switch only on the light and
		/// active-light types, so such a port reads 0.
		/// </summary>
		public void SetSensorLight(byte port, bool bActive)
		{
			SetSensor(port, NXTControlProgram.SENSOR_LIGHT);
			if (!bActive)
				SetSensorType(port, SENSOR_TYPE_LIGHT_INACTIVE);
		}
		
		public void SetSensorSound(byte port)
		{
			SetSensorSound(port, true);
		}
		
		/// <summary>
		/// With bdBScaling false, the type becomes the dBA variant. Neither sound type matches a
		/// case in the read switches, so those reads return 0 for either choice.
		/// </summary>
		public void SetSensorSound(byte port, bool bdBScaling)
		{
			SetSensor(port, NXTControlProgram.SENSOR_SOUND);
			if (!bdBScaling)
				SetSensorType(port, SENSOR_TYPE_SOUND_DBA);
		}
		
		public void SetSensorLowSpeed(byte port)
		{
			SetSensorLowSpeed(port, true);
		}
		
		/// <summary>
		/// The powered form records the 9V low-speed type and the other form records the plain one,
		/// both in raw mode.
		/// </summary>
		public void SetSensorLowSpeed(byte port, bool bIsPowered)
		{
			if (bIsPowered)
			{
				SetSensor(port, NXTControlProgram.SENSOR_LOWSPEED_9V);
			} else {
				SetSensor(port, NXTControlProgram.SENSOR_LOWSPEED);
			}
		}		
		
		/// <summary>
		/// The ultrasonic and energy-meter setters both record the powered low-speed configuration.
		/// SensorUS reads the control regardless of the recorded type.
		/// </summary>
		public void SetSensorUltrasonic(byte port)
		{
			SetSensorLowSpeed(port);
		}
		
		public void SetSensorEMeter(byte port)
		{
			SetSensorLowSpeed(port);
		}
		
		public void SetSensorTemperature(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_CELSIUS);
		}
		
		public void SetSensorColorFull(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_COLORFULL);
		}
		
		public void SetSensorColorRed(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_COLORRED);
		}
		
		public void SetSensorColorGreen(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_COLORGREEN);
		}
		
		public void SetSensorColorBlue(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_COLORBLUE);
		}
		
		public void SetSensorColorNone(byte port)
		{
			SetSensor(port, NXTControlProgram.SENSOR_COLORNONE);
		}
		
		/// <summary>
		/// Dispatches on field. A port outside S1..S4 or an unknown field returns 0, and the
		/// invalid-data field gives 0 when a control is stored and 1 when it is null.
		/// </summary>
		public uint GetInput(byte port, byte field)
		{
			//NOTE: We cannot implement this correctly yet
			uint umRet = 0;
			
			if (port >= S1 && port <= S4)
			{
				switch (field)
				{
					case TypeField:
						umRet = _sensortypes[port];
						break;
					case InputModeField:
						umRet = _sensormodes[port];
						break;
					case RawValueField:
						umRet = SensorRaw(port);
						break;
					case NormalizedValueField:
						umRet = SensorNormalized(port);
						break;
					case ScaledValueField:
						umRet = SensorScaled(port);
						break;
					case InvalidDataField:
						if (_sensors[port] != null)
							umRet = 0;
						else
							umRet = 1;
						break;
				}
			}
			return umRet;
		}
		
		/// <summary>
		/// Only the type and mode fields are written. The value is truncated to its low byte, so
		/// 0x1A0 is stored as 0xA0, and other fields are ignored.
		/// </summary>
		public void SetInput(byte port, byte field, uint value)
		{
			if (port >= S1 && port <= S4)
			{
				switch (field)
				{
					case TypeField:
						_sensortypes[port] = (byte)value;
						break;
					case InputModeField:
						_sensormodes[port] = (byte)value;
						break;
				}
			}
		}
		
		public uint Sensor(byte port)
		{
			return SensorScaled(port);
		}
		
		/// <summary>
		/// Reads the control only when the recorded type is touch, so a wired touch sensor reads
		/// false until SetSensorTouch or an equivalent type setting is made. A failed query also
		/// returns false.
		/// </summary>
		public bool SensorBoolean(byte port)
		{
			bool retVal = false;

			if (port >= S1 && port <= S4)
			{
				bool bRetVal;
				if (SensorType(port) == SENSOR_TYPE_TOUCH && _sensors[port] != null)
				{
					if (_sensors[port].queryValue<bool>(out bRetVal, DEFAULT_TIMEOUT))
						retVal = bRetVal;
				}
			}
			return retVal;
		}

		public byte SensorDigitalPinsDirection(byte port)
		{
			//We can't implement this one now
			return 0;
		}
		
		public byte SensorDigiPinsOutputLevel(byte port)
		{
			//We can't implement this one now
			return 0;
		}
		
		public byte SensorDigiPinsStatus(byte port)
		{
			//We can't implement this one now
			return 0;
		}
		
		/// <summary>
		/// Reports only whether a control reference is stored and does not query the device.
		/// Out-of-range ports count as invalid.
		/// </summary>
		public bool SensorInvalid(byte port)
		{
			bool retVal = true;
			if (port >= S1 && port <= S4)
			{
				if (_sensors[port] != null)
					retVal = false;
			}
			return retVal;
		}

		public byte SensorMode(byte port)
		{
			if (port >= S1 && port <= S4)
			{
				return _sensormodes[port];
			}
			
			return SENSOR_MODE_RAW;
		}
		
		/// <summary>
		/// Light types read a float and multiply by 1023, truncating, so 0.5 gives 511. Touch gives
		/// 1023 or 0, and every other recorded type returns 0.
		/// </summary>
		public uint SensorNormalized(byte port)
		{
			uint umRet = 0;
			if (port >= S1 && port <= S4)
			{
				switch (SensorType(port))
				{
					case SENSOR_TYPE_LIGHT:
					case SENSOR_TYPE_LIGHT_ACTIVE:
						float fRetVal;
						if (_sensors[port] != null && _sensors[port].queryValue<float>(out fRetVal, DEFAULT_TIMEOUT))
							umRet = (uint)(fRetVal * 1023);
						break;
					case SENSOR_TYPE_TOUCH:
						bool bRetVal;
						if (_sensors[port] != null && _sensors[port].queryValue<bool>(out bRetVal, DEFAULT_TIMEOUT))
						{
							if (bRetVal)
								umRet = 1023;
							else
								umRet = 0;
						}
						break;
				}
			}
			return umRet;
		}
		
		/// <summary>
		/// Uses the same mapping as SensorNormalized: light floats times 1023, and touch as 1023 or
		/// 0.
		/// </summary>
		public uint SensorRaw(byte port)
		{
			uint umRet = 0;
			if (port >= S1 && port <= S4)
			{
				switch (SensorType(port))
				{
					case SENSOR_TYPE_LIGHT:
					case SENSOR_TYPE_LIGHT_ACTIVE:
						float fRetVal;
						if (_sensors[port] != null && _sensors[port].queryValue<float>(out fRetVal, DEFAULT_TIMEOUT))
							umRet = (uint)(fRetVal * 1023);
						break;
					case SENSOR_TYPE_TOUCH:
						bool bRetVal;
						if (_sensors[port] != null && _sensors[port].queryValue<bool>(out bRetVal, DEFAULT_TIMEOUT))
						{
							if (bRetVal)
								umRet = 1023;
							else
								umRet = 0;
						}
						break;
				}
			}
			return umRet;
		}
		
		/// <summary>
		/// Light floats are multiplied by 100 and truncated, so 0.42 gives 42. Touch gives 100 or
		/// 0, and any other type, or a failed query, gives 0.
		/// </summary>
		public uint SensorScaled(byte port)
		{
			uint umRet = 0;
			if (port >= S1 && port <= S4)
			{
				switch (SensorType(port))
				{
					case SENSOR_TYPE_LIGHT:
					case SENSOR_TYPE_LIGHT_ACTIVE:
						float fRetVal;
						if (_sensors[port] != null && _sensors[port].queryValue<float>(out fRetVal, DEFAULT_TIMEOUT))
							umRet = (uint)(fRetVal * 100);
						break;
					case SENSOR_TYPE_TOUCH:
						bool bRetVal;
						if (_sensors[port] != null && _sensors[port].queryValue<bool>(out bRetVal, DEFAULT_TIMEOUT))
						{
							if (bRetVal)
								umRet = 100;
							else
								umRet = 0;
						}
						break;
				}
			}
			return umRet;
		}
		
		public byte SensorType(byte port)
		{
			if (port >= S1 && port <= S4)
			{
				return _sensortypes[port];
			}
			return SENSOR_TYPE_NONE;
		}
		
		/// <summary>
		/// SensorValue, SensorValueBool and SensorValueRaw are aliases for the scaled, boolean and
		/// raw reads.
		/// </summary>
		public uint SensorValue(byte port)
		{
			return SensorScaled(port);
		}
		
		public bool SensorValueBool(byte port)
		{
			return SensorBoolean(port);
		}
		
		public uint SensorValueRaw(byte port)
		{
			return SensorRaw(port);
		}
		
		/// <summary>
		/// Multiplies the control's float by 100 and caps the result at 255, so 1.5 gives 150 and
		/// 3.0 gives 255. A failed query or a null control gives 0.
		/// </summary>
		public uint SensorUS(byte port)
		{
			uint retDist = 0;
			
			if (port >= S1 && port <= S4)
			{
				if (_sensors[port] != null)
				{
					float temp;
					if (_sensors[port].queryValue<float>(out temp, DEFAULT_TIMEOUT))
					{
						retDist = (uint)(temp * 100);
					}
					if (retDist > 255)
						retDist = 255;
				}
			}

			return retDist;
		}
		
		/// <summary>
		/// Calls the two-argument form with an offset of 0.
		/// </summary>
		public int SensorHTGyro(byte port)
		{
			return SensorHTGyro(port, 0);
		}
		
		public int SensorHTGyro(byte port, int offset)
		{
			return 0;
		}

		public void SetSensorHTGyro(byte port)
		{
			//not exactly implementable
		}
		
		public int SensorHTCompass(byte port)
		{
			return 0;
		}
		
		public void ClearScreen()
		{
			//Waiting for better robotic monitors
		}
		
		public int TextOut(int x, int y, string str)
		{
			return TextOut(x, y, str, DRAW_OPT_NORMAL);
		}
		
		public int TextOut(int x, int y, string str, uint options)
		{
			//Waiting for better robotic monitors
			return 1;
		}
		
		public int NumOut(int x, int y, int value)
		{
			return NumOut(x, y, value, DRAW_OPT_NORMAL);
		}
		
		public int NumOut(int x, int y, int value, uint options)
		{
			//Waiting for better robotic monitors
			return 1;
		}
		
		public int PlayTone(uint frequency, uint duration)
		{
			//NOT NXT CODE FOR REAL
			//Do something like the robot actually beeping, maybe eventually.
			return 1;
		}
		
		/// <summary>
		/// Blocks the calling thread for ms milliseconds with Thread.Sleep, and Off relies on it
		/// for its 10 ms pause.
		/// </summary>
		public void Wait(int ms)
		{
			Thread.Sleep(ms);
		}

		private int SendMessage(byte queue, string msg)
		{
			//NOT NXT CODE FOR REAL
			return 1;
		}

		private int ReceiveMessage(byte queue, bool clear, out string msg)
		{
			//NOT NXT CODE FOR REAL
			msg = "";
			return 1;
		}

		private bool ButtonPressed(byte btn, bool resetCount)
		{
			//NOT NXT CODE FOR REAL
			return false;
		}
		
	}
}
