/*
 * Declares a COM-visible interface whose members late-bound callers reach through the fixed
 * dispatch numbers 1 to 19 rather than by name.
 */
using System;
using System.Runtime.InteropServices;

namespace SelviRo
{
	[ComVisible(true)]
	[Guid("10EB32CC-302A-4EBB-B9A3-F221AF5D3A51")]
	public interface ISelviRo
	{
		/// <summary>
		/// Keep each DispId stable and unique, since callers bind to these numbers.
		/// </summary>
		[DispId(1)]
		bool Init(string sName, IntPtr hWnd, int nFpsNum, int nFpsDen);

		[DispId(2)]
		bool DeInit();

		[DispId(3)]
		bool Load(string sFilename);

		[DispId(4)]
		bool Reset();

		/// <summary>
		/// Both ints are passed by reference, so the callee can write values back to the caller.
		/// </summary>
		[DispId(5)]
		bool GetSize(ref int nWidth, ref int nHeight);

		[DispId(6)]
		void SetNotify(IntPtr hWndNotify, int nMessage);

		[DispId(7)]
		string GetStoryboard();

		[DispId(8)]
		int StoryboardExist(string sName);

		[DispId(9)]
		bool TransitionIn();

		[DispId(10)]
		bool TransitionOut();

		[DispId(11)]
		bool TransitionTick();

		[DispId(12)]
		bool IsTransitionStoped();

		[DispId(13)]
		bool Play();

		[DispId(14)]
		bool Stop();

		[DispId(15)]
		int GetState();

		[DispId(16)]
		string GetProps();

		[DispId(17)]
		bool SetProps(string sJson);

		[DispId(18)]
		bool BeginStoryboard(string sName);

		[DispId(19)]
		bool EndStoryboard();
	}
}
