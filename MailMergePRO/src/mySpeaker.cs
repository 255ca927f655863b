/*
 * Plays tones through the Win32 Beep call, using note pitches derived from a base frequency,
 * either on the caller's thread or on a new one.
 */
using System;
using System.Runtime.InteropServices;

namespace MailMergePRO
{
	public class mySpeaker
	{
		public static readonly double Do=32;
		/// <summary>
		/// Each semitone multiplies Do by 1.0595, so Re is about 32 × 1.1225 ≈ 35.9.
		/// </summary>
		public static readonly double Re=Do * Math.Pow(1.0595, 2);
		public static readonly double Mi=Do * Math.Pow(1.0595, 4);
		public static readonly double Fa=Do * Math.Pow(1.0595, 5);
		public static readonly double Sol=Do * Math.Pow(1.0595, 7);
		public static readonly double La=Do * Math.Pow(1.0595, 9);
		public static readonly double Si=Do * Math.Pow(1.0595, 11);

		[DllImport("kernel32.dll")] // uses the Win32API
		public static extern bool Beep(int freq, int dur);

		public static void TestSpeaker()
		{
			// Multiplying by 2^4 raises each note four octaves, so Do plays at 512 Hz; each call
			// waits 300 ms.
			Beep((int)(Do*Math.Pow(2, 4)), 300);
			Beep((int)(Mi*Math.Pow(2, 4)), 300);
			Beep((int)(Sol*Math.Pow(2, 4)), 300);
			Beep((int)(Do*Math.Pow(2, 5)), 300);
		}	

		public static void AsyncBeep(int Frequence, int Duree)
		{
			System.Threading.Thread t;
			Beeper b=new Beeper(Frequence,Duree);
			// ThreadStart passes no arguments, so the Beeper object carries frequency and duration
			// into the thread.
			t=new System.Threading.Thread(new System.Threading.ThreadStart(b.Beeping));
			t.Start();
		}	

		private class Beeper
		{
			public int Frequence,Duree;

			public void Beeping ()
			{
				Beep(Frequence, Duree);
			}
			public Beeper(int Frequence, int Duree)
			{
				this.Frequence=Frequence;
				this.Duree=Duree;
			}
		}
	}
}
