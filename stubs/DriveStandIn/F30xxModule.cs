// Stand-in drive: a plain stand-in for the motor drives, not part of the product.
// One F30xx module (F3005, F3010, F3015): it speaks only the console protocol and answers "R00",
// bare as MiCom's F30xx probe sends it or behind the address DialogueModule puts in front, with
// its 8-character value and no address echo. On
// the command line it is given with its MiCom address in the F30xx band, e.g. 196609 (0x30001).
namespace DriveStandIn
{
	class F30xxModule : Module
	{
		const string Value = "00001000";

		public F30xxModule(int address, string type)
		{
			Address = address;
			Type = type;
		}

		public override string Answer(string command, bool console)
		{
			return console && (command == "R00" || (command.Length == 5 && command.EndsWith("R00"))) ? Value : null;
		}
	}
}
