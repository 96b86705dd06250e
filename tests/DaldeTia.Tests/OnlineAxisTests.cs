using System;
using System.Collections.Generic;
using System.Threading;
using DaldeTia.Axe;
using DaldeTia.Com;
using Xunit;

namespace DaldeTia.Tests
{
	/// <summary>
	/// The axis components on line on the stand-in drive, one module of each type.
	/// </summary>
	public class OnlineAxisTests
	{
		/// <summary>
		/// These are address/type pairs as the drive expects them; the component created for each
		/// address must match its type.
		/// </summary>
		static readonly string[] Modules = { "1", "BMAC", "2", "BMAC_H", "3", "DMAC17", "4", "DMAC23", "5", "DMAC34", "6", "UMAC" };

		/// <summary>
		/// Binding must set the MiCom and the address before AxeOnLine is checked, so that the axis
		/// can reach its module.
		/// </summary>
		static T Bind<T>(T axe, MiCom com, int address, List<int> errors) where T : MIAxe
		{
			axe._Dialog = com;
			axe.Address = address;
			axe.OnError += (s, e) => errors.Add(e.ErrorCode);
			Assert.True(axe.AxeOnLine);
			return axe;
		}

		[Fact]
		public void Registers_are_read_and_written_online()
		{
			var errors = new List<int>();
			using (Online.Start(Modules))
			{
				MiCom com = Online.Com();
				var bmac = Bind(new BMac(), com, 1, errors);
				var bmacH = Bind(new BMac_H(), com, 2, errors);
				var dmac17 = Bind(new DMac17(), com, 3, errors);
				var dmac23 = Bind(new DMac23(), com, 4, errors);
				var dmac34 = Bind(new DMac34(), com, 5, errors);
				var umac = Bind(new uMac(), com, 6, errors);
				// each: its own register, a value kept, a value CheckForValue refuses
				var cases = new (MIAxe axe, Func<string> get, Action<string> set, string ok, string bad)[] {
					(bmac, () => bmac.Current_Ratio, v => bmac.Current_Ratio = v, "+700", "+2000"),
					(bmacH, () => bmacH.Rated_Current, v => bmacH.Rated_Current = v, "+6500", "+8000"),
					(dmac17, () => dmac17.Torque_Ratio, v => dmac17.Torque_Ratio = v, "+70", "+150"),
					(dmac23, () => dmac23.High_Speed, v => dmac23.High_Speed = v, "+12345", "+400001"),
					(dmac34, () => dmac34.Output_A1, v => dmac34.Output_A1 = v, "+3", "x"),
					(umac, () => umac.Low_Speed, v => umac.Low_Speed = v, "+300", "-1"),
				};
				foreach (var c in cases)
				{
					c.set(c.ok);
					Assert.Equal(c.ok, c.get());
					// A value that CheckForValue refuses throws before anything is sent, and the
					// value read back stays the good one.
					Assert.Throws<ArgumentException>(() => c.set(c.bad));
					Assert.Equal(c.ok, c.get());

					// an error the drive holds refuses the move and raises OnError, until acquitted
					Assert.Equal(0, c.axe.SendCommand("#ERR := 3"));
					Assert.Equal("3", c.axe.Error);
					c.axe.Move_To = "+100";
					Assert.Contains(212, errors);
					errors.Clear();
					Assert.Equal(0, c.axe.Acquit_Error());
					c.axe.Move_To = "+100";
					Assert.Empty(errors);
				}
				com.SetOffLine();
			}
			// off line, uMac keeps its speed defaults
			Assert.Equal("+60000", new uMac().High_Speed);
			Assert.Equal("+6000", new uMac().Low_Speed);
		}

		[Fact]
		public void Moves_stop_halt_and_module_reset()
		{
			var errors = new List<int>();
			using (Online.Start(Modules))
			{
				MiCom com = Online.Com();
				foreach (MIAxe axe in new MIAxe[] { Bind(new BMac(), com, 1, errors), Bind(new uMac(), com, 6, errors) })
				{
					axe.Power = MIAxe.OnOffOptions.ON;
					axe.High_Speed = "+100000";
					axe.Move_To = "+5000";
					Wait(() => axe.Position == "+5000");
					// Move_On is relative, so -1000 from 5000 ends at 4000.
					axe.Move_On = "-1000";
					Wait(() => axe.Position == "+4000");

					axe.Move_Speed = "+20000";
					// During a free run the profile speed reads the signed move speed; after Stop
					// it reads +0, and the position no longer changes.
					Assert.Equal("+20000", axe.Profile_Speed);
					Assert.Equal(0, axe.Stop());
					Assert.Equal("+0", axe.Profile_Speed);
					string stopped = axe.Position;
					Thread.Sleep(50);
					Assert.Equal(stopped, axe.Position);

					axe.Move_Speed = "-20000";
					Assert.Equal(0, axe.Halt());
					Assert.Equal("+0", axe.Profile_Speed);

					Assert.Equal(0, axe.Module_Reset());
					Assert.Equal(MIAxe.OnOffOptions.OFF, axe.Power);
				}
				Assert.Empty(errors);
				com.SetOffLine();
			}
		}

		[Fact]
		public void Status_flags_follow_the_drive()
		{
			var errors = new List<int>();
			using (Online.Start(Modules))
			{
				MiCom com = Online.Com();
				var bmac = Bind(new BMac(), com, 1, errors);
				var dmac34 = Bind(new DMac34(), com, 5, errors);
				var umac = Bind(new uMac(), com, 6, errors);

				bmac.Close_Loop = MIAxe.OnOffOptions.ON;
				// The loop, power and brake flags are separate status bits, so setting one leaves
				// the others as they were.
				Assert.Equal(MIAxe.OnOffOptions.ON, bmac.Close_Loop);
				Assert.Equal(MIAxe.OnOffOptions.OFF, bmac.Power);

				dmac34.Power = MIAxe.OnOffOptions.ON;
				Assert.Equal(MIAxe.OnOffOptions.ON, dmac34.Power);
				dmac34.Brake = MIAxe.OnOffOptions.OFF;
				Assert.Equal(MIAxe.OnOffOptions.OFF, dmac34.Brake);
				dmac34.Brake = MIAxe.OnOffOptions.ON;
				dmac34.Power = MIAxe.OnOffOptions.OFF;
				Assert.Equal(MIAxe.OnOffOptions.OFF, dmac34.Power);
				Assert.Equal(MIAxe.OnOffOptions.ON, dmac34.Brake);

				umac.EndsMoveMode = uMac.EndsMoveModeOptions.HALT;
				Assert.Equal(uMac.EndsMoveModeOptions.HALT, umac.EndsMoveMode);
				Assert.Empty(errors);
				com.SetOffLine();
			}
		}

		/// <summary>
		/// Fails the test if the condition is still false after 3 seconds, and checks it again
		/// every 20 ms until then.
		/// </summary>
		static void Wait(Func<bool> done)
		{
			DateTime end = DateTime.Now.AddSeconds(3);
			while (!done())
			{
				Assert.True(DateTime.Now < end);
				Thread.Sleep(20);
			}
		}
	}
}
