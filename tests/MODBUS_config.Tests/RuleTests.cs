// The rules the jobs rest on: MODBUS RTU frames, CRC and error codes of SerialPortClass (against a device the test
// plays), the parameter types read and written through the stand-in, the hex text of HexToStr/StrToHex, SHA-1 and the
// password answer, and the sample device type as CreateDevice and FillGrid read it.
using System;
using System.Collections.Generic;
using System.Linq;
using Xunit;

namespace MODBUS_config.Tests
{
	/// <summary>
	/// Tests that talk to a device open a Line in a using block, so it is disposed even when an
	/// assertion fails; Line(false) answers through the handler given to Play, while Line() answers
	/// the reads below with the sample device's values by itself.
	/// </summary>
	public class RuleTests
	{
		/// <summary>
		/// Formats bytes as upper-case hex pairs joined by single spaces, e.g. {0x01, 0xC4} gives
		/// "01 C4", the form the expected frames below are written in.
		/// </summary>
		static string Hex(IEnumerable<byte> b) { return BitConverter.ToString(b.ToArray()).Replace('-', ' '); }

		[Fact]
		public void Requests_AreRtuFramesWithCrcAndAnswersAreDecoded()
		{
			using (var line = new Line(false))
			{
				var got = new List<string>();
				// The handler receives each request frame and returns the answer frame; q[0] is
				// the unit address and q[1] the function code.
				line.Play(q =>
				{
					got.Add(Hex(q));
					switch (q[1])
					{
						case 3: return Line.Frame(q[0], 3, 4, 0x12, 0x34, 0xAB, 0xCD);
						// Byte count 2, then 0x05 and 0x02: coils are packed low bit first, so
						// 0x05 sets coils 0 and 2 and 0x02 sets coil 9, the pattern asserted
						// below.
						case 1: return Line.Frame(q[0], 1, 2, 0x05, 0x02);
						// Functions 06, 10 and 0F are answered with the first six request bytes
						// (address, function, start, count or value) and a new CRC.
						default: return Line.Frame(q.Take(6).ToArray());
					}
				});
				SerialPortClass p = SerialPortClass.CreateSerialPort(Line.Port);
				Assert.True(p.OpenPort());
				byte err = 0;
				// Four data bytes give two registers, high byte first: 12 34 becomes 0x1234.
				Assert.Equal(new ushort[] { 0x1234, 0xABCD }, p.ReadRegisters03(1, 0x0000, 2, ref err));
				Assert.Equal(new ushort[] { 1, 0, 1, 0, 0, 0, 0, 0, 0, 1 }, p.ReadCoils01(1, 16, 10, ref err));
				Assert.True(p.WriteRegister06(1, 0x0408, 5, ref err));
				Assert.True(p.WriteRegisters10(2, 0x0401, 2, new ushort[] { 0x1234, 0x5678 }, ref err));
				Assert.True(p.WriteCoils0F(1, 16, 10, new ushort[] { 1, 0, 1, 0, 0, 0, 0, 0, 0, 1 }, ref err));
				p.Close();
				// The exact request bytes; the last two are the CRC, low byte first, and in the
				// 0x10 frame the byte count 04 comes before the data 12 34 56 78.
				Assert.Equal(new[] {
					"01 03 00 00 00 02 C4 0B",
					"01 01 00 10 00 0A BD C8",
					"01 06 04 08 00 05 C9 3B",
					"02 10 04 01 00 02 04 12 34 56 78 74 D3",
					"01 0F 00 10 00 0A 02 05 02 65 39" }, got);
				// Frame appends the CRC to the given bytes; running CRC16 over a whole frame
				// including its CRC gives 0.
				byte[] f = Line.Frame(1, 3, 0, 0, 0, 10);
				Assert.Equal("01 03 00 00 00 0A C5 CD", Hex(f));
				Assert.Equal(0, SerialPortClass.CRC16(f, f.Length));
			}
		}

		/// <summary>
		/// Each case spoils the answer to a read of two registers at 0x0400 in one way: 254 no
		/// answer, 253 bad CRC, 252 wrong address, 251 wrong function, 250 odd byte count, 249 too
		/// few bytes, 248 too many bytes, a cut frame or a differing write echo, 255 a port never
		/// opened, and the device's exception code as is.
		/// </summary>
		[Theory]
		[InlineData("silent", 254)]
		[InlineData("crc", 253)]
		[InlineData("address", 252)]
		[InlineData("function", 251)]
		[InlineData("odd", 250)]
		[InlineData("fewer", 249)]
		[InlineData("more", 248)]
		[InlineData("cut", 248)]
		[InlineData("exception", 2)]
		[InlineData("echo", 248)]
		[InlineData("closed", 255)]
		public void FaultyAnswers_GiveTheirErrorCodes(string fault, int code)
		{
			using (var line = new Line(false))
			{
				line.Play(q =>
				{
					switch (fault)
					{
						// The frame is built with a correct CRC, then the low bit of its last byte
						// is flipped.
						case "crc": byte[] a = Line.Frame(1, 3, 4, 0, 1, 0, 2); a[a.Length - 1] ^= 1; return a;
						case "address": return Line.Frame(2, 3, 4, 0, 1, 0, 2);
						case "function": return Line.Frame(1, 4, 4, 0, 1, 0, 2);
						// A byte count of 3 cannot hold whole 16-bit registers.
						case "odd": return Line.Frame(1, 3, 3, 0, 1, 0);
						case "fewer": return Line.Frame(1, 3, 2, 0, 1);
						case "more": return Line.Frame(1, 3, 6, 0, 1, 0, 2, 0, 3);
						// The header promises 4 data bytes but only 2 follow.
						case "cut": return Line.Frame(1, 3, 4, 0, 1);
						// 0x83 is function 3 with the high bit set, an exception answer whose code
						// 2 ends up in err.
						case "exception": return Line.Frame(1, 0x83, 2);
						// Echoes a write of 6 while 5 was requested.
						case "echo": return Line.Frame(1, 6, 0x04, 0x08, 0, 6);
						// Returning null sends no answer; the "silent" case relies on this.
						default: return null;
					}
				});
				SerialPortClass p = SerialPortClass.CreateSerialPort(Line.Port);
				// For "closed" the port is never opened, so the read must fail with 255.
				if (fault != "closed")
					p.OpenPort();
				byte err = 0;
				// Only the echo case writes; every other case reads, and a failed read returns
				// null.
				if (fault == "echo")
					Assert.False(p.WriteRegister06(1, 0x0408, 5, ref err));
				else
					Assert.Null(p.ReadRegisters03(1, 0x0400, 2, ref err));
				p.Close();
				Assert.Equal(code, err);
			}
		}

		[Fact]
		public void ParameterTypes_AreReadAsTheDeviceHoldsThem()
		{
			using (new Line())
			{
				Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(SerialPortClass.CreateSerialPort(Line.Port), 0x01000040, 4000, 1);
				// Joining every error text lets one assertion show that the read of each parameter
				// succeeded.
				Assert.Equal("", string.Concat(d.ParametersList.Cast<Parameter_Class>().Select(p => p.ReadParam())));
				Parameter_Class P(string n) => d.GetParameterByName(n);
				Assert.Equal((23.5f, 1.25f, 1.5f, 0.25f), (P("temp").FloatVal, P("gain").FloatVal, P("kA").FloatVal, P("tol").FloatVal));
				Assert.Equal(((ushort)1234, (short)-12, (ushort)512, (ushort)3, (ushort)2024), (P("count").UshortVal, P("offs").SshortVal, P("kB").UshortVal, P("var").UshortVal, P("year").UshortVal));
				// mode is a List whose register holds index 1; tag is 16 characters padded with
				// spaces; cfg is hex text in memory byte order, as HexText_RoundTripsInMemoryOrder
				// shows.
				Assert.Equal(("Измерение", "TAG-0001        ", "3412"), (P("mode").GetCurrListString(), P("tag").StringVal, P("cfg").StringVal));
				Assert.Equal((true, false, true), (P("outen").BoolVal, P("alarm").BoolVal, P("lock").BoolVal));
				Assert.Equal(((ushort)100, (ushort)900), (P("lo").UshortVal, P("hi").UshortVal));
				Assert.Equal((false, true), (P("rel1").BoolVal, P("rel2").BoolVal));
			}
		}

		[Fact]
		public void ParameterTypes_AreWrittenToTheirRegisters()
		{
			using (new Line())
			{
				SerialPortClass port = SerialPortClass.CreateSerialPort(Line.Port);
				Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(port, 0x01000040, 4000, 1);
				Parameter_Class P(string n) => d.GetParameterByName(n);
				// Each parameter is read first, so it holds the device's current value before the
				// writes.
				foreach (Parameter_Class p in d.ParametersList)
					p.ReadParam();
				Assert.Equal("", P("gain").WriteParam(3.75f) + P("offs").WriteParam((short)-300) + P("mode").WriteParam("Калибровка")
					+ P("tag").WriteParam("HELLO") + P("outen").WriteParam(false) + P("lock").WriteParam(false) + P("lo").WriteParam((ushort)7)
					+ P("rel1").WriteParam(true) + P("cfg").WriteParam("ABCD") + P("kA").WriteParam(2.5f) + P("count").WriteParam((ushort)1));
				byte err = 0;
				port.OpenPort();
				// Registers 4096..4115 hold the ordinary parameters, coils 16 and 17 the relays,
				// and 4116..4117 kA.
				ushort[] r = port.ReadRegisters03(1, 4096, 20, ref err);
				ushort[] c = port.ReadCoils01(1, 16, 2, ref err);
				ushort[] k = port.ReadRegisters03(1, 4116, 2, ref err);
				port.Close();
				// Traced: gain 3.75f is 0x40700000 at 4098..4099, offs -300 is 0xFED4, Калибровка
				// is list index 2, HELLO is space-padded to 8 registers, the bits register 4112 is
				// 0 after outen and lock were cleared, "ABCD" lands as 0xCDAB, lo is 7, hi keeps
				// 900 (0x0384), and kA 2.5f is 0x40200000.
				Assert.Equal("41BC 0000 4070 0000 04D2 FED4 0002 4845 4C4C 4F20 2020 2020 2020 2020 2020 0000 0000 CDAB 0007 0384 4020 0000",
					string.Join(" ", r.Concat(k).Select(v => v.ToString("X4"))));
				Assert.Equal(new ushort[] { 1, 1 }, c);
				P("cfg").ReadParam();
				Assert.Equal("ABCD", P("cfg").StringVal);
				P("lock").BoolVal = true;
				// Setting BoolVal changes only the object; InvalidateParam then writes it, and
				// register 4112 becomes 2 because outen and alarm are 0.
				Assert.Equal("", P("lock").InvalidateParam());
				port.OpenPort();
				Assert.Equal((ushort)2, port.ReadRegisters03(1, 4112, 1, ref err)[0]);
				port.Close();
			}
		}

		[Fact]
		public void Clusters_PackEachMemberAsItsOwnReadAndWriteDo()
		{
			using (new Line())
			{
				SerialPortClass port = SerialPortClass.CreateSerialPort(Line.Port);
				Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(port, 0x01000040, 4000, 1);
				Parameter_Class P(string n) => d.GetParameterByName(n);
				// lo (offset 5) and hi as a signed short at 4114..4115
				P("lo").AddedValue = 5;
				P("hi").Type = Parameter_Class.ParType.Sshort;
				// Reading lo reads its whole cluster: the device's 100 becomes 105 with the
				// offset, and hi's 900 is read as a signed short.
				Assert.Equal("", P("lo").ReadParam());
				Assert.Equal(((ushort)105, (short)900), (P("lo").UshortVal, P("hi").SshortVal));
				// Writing hi writes the whole cluster: lo goes back as 105 - 5 = 100 (0x0064) and
				// -3 as 0xFFFD.
				Assert.Equal("", P("hi").WriteSshort(-3));
				// kA (float, offset 1) with kB in its cluster at 4116..4118
				P("kA").AddedValue = 1;
				P("kA").Claster.Add(P("kB"));
				P("kB").StartReg = 4116;
				P("kB").Grupped = true;
				P("kA").FloatVal = 3.5f;
				// Writing kB also writes kA from its cluster: 3.5 - 1 = 2.5f gives 0x40200000 at
				// 4116..4117, and kB's 600 (0x0258) follows at 4118, not at the StartReg of 4116
				// set above.
				Assert.Equal("", P("kB").WriteUshort(600));
				byte err = 0;
				port.OpenPort();
				ushort[] r = port.ReadRegisters03(1, 4114, 5, ref err);
				port.Close();
				Assert.Equal("0064 FFFD 4020 0000 0258", string.Join(" ", r.Select(v => v.ToString("X4"))));
				// 8 + 16 bits take two registers
				P("lo").bitsCount = 8;
				// Eight bits of lo and the 16 of hi do not fit in one register, so the count is 2.
				Assert.Equal(2, P("lo").ClasterParCount());
			}
		}

		[Fact]
		public void DeviceFailures_AreNotReportedAsSuccess()
		{
			using (var line = new Line(false))
			{
				int writes = 0;
				line.Play(q =>
				{
					// Every request other than a read is counted as a write and echoed.
					if (q[1] != 3)
					{
						writes++;
						return Line.Frame(q.Take(6).ToArray());
					}
					// the register of the bits fails to read; the command registers end with status 2 (failure)
					return (q[2] << 8 | q[3]) == 4112 ? Line.Frame(q[0], 0x83, 4) : Line.Frame(q[0], 3, 2, 0, 2);
				});
				Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(SerialPortClass.CreateSerialPort(Line.Port), 0x01000040, 4000, 1);
				// Each command must report text starting with "Ошибка" because its status read
				// ends with 2.
				Assert.All(new[] { d.GoRESET(), d.GoDEFAULT_SET(), d.GoRESTORE_CLB(), d.GoINIT_ALL(), d.GoSAVE_CLB() }, m => Assert.StartsWith("Ошибка", m));
				// Resetting the counter makes the assertion below count only what the two lock
				// calls send.
				writes = 0;
				Assert.NotEqual("", d.GetParameterByName("lock").WriteParam(false));
				Assert.NotEqual("", d.GetParameterByName("lock").InvalidateParam());
				// lock lives in register 4112, whose read fails, so both calls must return an
				// error without sending any write.
				Assert.Equal(0, writes);
			}
		}

		[Fact]
		public unsafe void HexText_RoundTripsInMemoryOrder()
		{
			// No port is opened: HexToStr and StrToHex work on raw memory.
			var p = new SerialPortClass();
			string s = "";
			ushort u = 0x1234;
			// u is stored low byte first, so its bytes 34 12 give "3412".
			p.HexToStr((byte*)&u, ref s, 2);
			Assert.Equal("3412", s);
			u = 0;
			// The 0x prefix is accepted and the text is read back in memory order, restoring
			// 0x1234.
			Assert.True(p.StrToHex((byte*)&u, "0x3412", 4, 0));
			Assert.Equal(0x1234, u);
			float f = 1.5f, g = 0;
			p.HexToStr((byte*)&f, ref s, 4);
			// Eight hex characters fill the four bytes of a float, and the round trip restores
			// 1.5f exactly.
			Assert.True(p.StrToHex((byte*)&g, s, 8, 0));
			Assert.Equal(1.5f, g);
			// Text with non-hex characters is rejected.
			Assert.False(p.StrToHex((byte*)&u, "ZZ", 4, 0));
			// the byte array form: at most SrcLen bytes, or Base64 text backwards (Napr not 0)
			byte[] b = new byte[2];
			// Only the first 2 bytes, 12 and AB, are taken.
			Assert.True(p.StrToHex(b, "0x12AB34", 2, 0));
			Assert.Equal(new byte[] { 0x12, 0xAB }, b);
			Assert.True(p.StrToHex(b, "1", 1, 0));
			Assert.True(p.StrToHex(b, "AQI=", 4, 1));
			Assert.Equal(new byte[] { 1, 2 }, b);
			// With Napr 1, text that is not Base64 is rejected.
			Assert.False(p.StrToHex(b, "не Base64", 9, 1));
		}

		[Fact]
		public void Identification_ModelAndVersionTextRoundTripThroughTheDevice()
		{
			using (new Line())
			{
				Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(SerialPortClass.CreateSerialPort(Line.Port), 0, 4000, 2);
				Assert.Equal("", d.ModelWrite("12345678") + d.VERWrite("ABC"));
				// Model is cleared so that the value checked comes from the registers at 0x00D2,
				// not from the object.
				d.Model = 0;
				byte err = 0;
				d.ParentPort.OpenPort();
				ushort[] m = d.ParentPort.ReadRegisters03(2, 0x00D2, 2, ref err);
				Assert.Equal("", d.VERRead());
				d.ParentPort.Close();
				uint model = ((uint)m[0] << 16) | m[1], ver = d.VER;
				// The model text is stored in memory order, so bytes 12 34 56 78 read low first
				// make 0x78563412; "ABC" becomes 0xBC0A0000.
				Assert.Equal((0x78563412u, 0xBC0A0000u), (model, ver));
				string a = "", b = "";
				unsafe
				{
					d.ParentPort.HexToStr((byte*)&model, ref a, 4);
					d.ParentPort.HexToStr((byte*)&ver, ref b, 4);
				}
				// HexToStr turns both back into text: the model as written, the version
				// left-padded with zeros to eight digits.
				Assert.Equal(("12345678", "00000ABC"), (a, b));
			}
		}

		[Theory]
		[InlineData("abc", "A9993E364706816ABA3E25717850C26C9CD0D89D")]
		[InlineData("", "DA39A3EE5E6B4B0D3255BFEF95601890AFD80709")]
		[InlineData("abcdbcdecdefdefgefghfghighijhijkijkljklmklmnlmnomnopnopq", "84983E441C3BD26EBAAE4AA1F95129E5E54670F1")]
		public void Sha1_GivesTheKnownDigest(string text, string digest)
		{
			// The input is split over two SHA1Input calls, so the digest also checks that the
			// context keeps its state between calls; for empty text both inputs are empty.
			var c = new MyCrypting.SHA1.SHA1Context();
			byte[] b = System.Text.Encoding.ASCII.GetBytes(text), r = new byte[20];
			Assert.Equal(0, MyCrypting.SHA1.SHA1Reset(ref c));
			Assert.Equal(0, MyCrypting.SHA1.SHA1Input(ref c, b.Take(b.Length / 2).ToArray()));
			Assert.Equal(0, MyCrypting.SHA1.SHA1Input(ref c, b.Skip(b.Length / 2).ToArray()));
			Assert.Equal(0, MyCrypting.SHA1.SHA1Result(ref c, ref r));
			Assert.Equal(digest, Hex(r).Replace(" ", ""));
		}

		[Fact]
		public void WriteShaCode_AnswersTheChallengeWithTheDigestOfChallengeLevelAndPassword()
		{
			using (var line = new Line(false))
			{
				// The 22 challenge bytes 11, 22, ... 242 are served as 11 registers.
				byte[] challenge = Enumerable.Range(1, 22).Select(i => (byte)(i * 11)).ToArray(), answer = null;
				line.Play(q =>
				{
					if (q[1] == 3)
						return Line.Frame(new byte[] { 1, 3, 22 }.Concat(challenge).ToArray());
					// In the 0x10 request the 7 bytes before the data are the address, function,
					// start, count and byte count.
					answer = q.Skip(7).Take(22).ToArray();
					return Line.Frame(q.Take(6).ToArray());
				});
				Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(SerialPortClass.CreateSerialPort(Line.Port), 0, 4000, 1);
				byte[] password = System.Text.Encoding.ASCII.GetBytes("secret");
				Assert.Equal("", d.WriteSHAcode(0x1A, password));

				// message: the 21 bytes of the 11 registers from the last byte back, then the level and the password
				byte[] message = new byte[21];
				for (int i = 0; i < 21; i++)
					message[20 - i] = challenge[i];
				byte[] h = System.Security.Cryptography.SHA1.Create().ComputeHash(message.Concat(new byte[] { 0x1A }).Concat(password).ToArray());
				// answer: the five words of the digest last first, then the level, in 11 registers
				byte[] expected = Enumerable.Range(0, 5).SelectMany(j => h.Skip(4 * (4 - j)).Take(4)).Concat(new byte[] { 0x1A, 0 }).ToArray();
				Assert.Equal(Hex(expected), Hex(answer));
			}
		}

		[Fact]
		public void CreateDevice_ReadsTheSampleTypeAndFillGridItsGrids()
		{
			// ApplicationDIR is set to the test output folder, trailing slash removed, before any
			// device is created.
			Constants.ApplicationDIR = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/');
			var port = new SerialPortClass();
			// Device type 4001 gives null.
			Assert.Null(Dev_Universal_Class.CreateDevice(port, 0, 4001, 1));
			Dev_Universal_Class d = Dev_Universal_Class.CreateDevice(port, 0x01000040, 4000, 3);
			Assert.Equal(("Образец 4000", 25, (byte)3), (d.Name, d.ParametersList.Count, d.Address));
			Parameter_Class P(string n) => d.GetParameterByName(n);
			Assert.Equal(new[] { "Float", "Ushort", "Sshort", "List", "String", "Bool", "bit1", "bit2", "GoGoBtn" },
				new[] { "temp", "count", "offs", "mode", "tag", "outen", "alarm", "lock", "blink" }.Select(n => P(n).Type.ToString()));
			// temp is read-only; gain is writable and starts at register 4098.
			Assert.Equal((true, false, 4098, "Коэффициент усиления (gain)"), (P("temp").ReadOnly, P("gain").ReadOnly, (int)P("gain").StartReg, P("gain").FullName));
			Assert.Equal("Выключен|Измерение|Калибровка|", P("mode").strListLine);
			Assert.Equal((true, true, 1), (P("cfg").HEXedited, P("blink").Wait, (int)P("blink").BtnValue));
			Assert.Equal((Parameter_Class.SecurityEnum.Adjuster, Parameter_Class.SecurityEnum.OTK), (P("kA").Security, P("var").Security));
			// lo's cluster holds only hi; hi and rel2 are marked Grupped, lock is not.
			Assert.Equal(new[] { P("hi") }, P("lo").Claster.Cast<Parameter_Class>());
			Assert.Equal((true, false, true), (P("hi").Grupped, P("lock").Grupped, P("rel2").Grupped));
			Assert.Equal((Parameter_Class.CommandType.Cmd010F, 2), (P("rel1").RWcommand, (int)P("rel1").ClasterParCount()));
			Assert.Equal(2, P("lo").ClasterParCount());

			// The sample type has no init grid.
			Assert.Null(d.InitGrid.Grid);
			Assert.Equal(new[] { "Измерение", "Настройки" }, d.ParamGrid.Cast<Grid_Class>().Select(g => g.Name));
			Parameter_Class[,] g1 = ((Grid_Class)d.ParamGrid[0]).Grid;
			// Four rows by three columns; row 0 begins with the header cell "Опрос", which has no
			// type, and column 0 of rows 1 and 3 holds exchange switches, on and off.
			Assert.Equal((4, 3), (g1.GetLength(0), g1.GetLength(1)));
			Assert.Equal(new[] { 60, 200, 120 }, ((Grid_Class)d.ParamGrid[0]).ColWidth);
			Assert.Equal(("Опрос", Parameter_Class.ParType.None), (g1[0, 0].FullName, g1[0, 0].Type));
			Assert.Equal((Parameter_Class.ParType.ExchangeSwitch, true, false), (g1[1, 0].Type, g1[1, 0].BoolVal, g1[3, 0].BoolVal));
			// Grid cells are the same objects that GetParameterByName returns.
			Assert.Same(P("temp"), g1[1, 2]);
			Assert.Equal((true, true, true, false, false), (P("temp").Exchangeable, P("temp").GraphExchangeable, P("alarm").Exchangeable, P("alarm").GraphExchangeable, P("tag").Exchangeable));
			Assert.Same(P("blink"), ((Grid_Class)d.ParamGrid[1]).Grid[12, 1]);
			Assert.Same(P("var"), d.OTKGrid.Grid[1, 1]);
			Assert.Same(P("kB"), d.AdjusterGrid.Grid[2, 1]);
		}
	}
}
