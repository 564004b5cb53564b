/*
 * Defines a COM-visible interface whose fixed GUID and dispatch IDs let COM clients, including
 * late-bound IDispatch callers, invoke its members; changing either breaks callers already bound
 * to them. Most members report success as a bool, and properties cross the boundary as a JSON
 * string.
 */
using System;
using System.Runtime.InteropServices;

namespace XAMLTitle
{
    [ComVisible (true)]
    [Guid ("3D139356-F26E-4C33-A81D-DCE1AFAE01AF")]
    public interface IXAMLTitle
    {
        /// <summary>
        /// Frame rate arrives as a numerator and denominator pair, so 30000 and 1001 express about
        /// 29.97 frames per second.
        /// </summary>
        [DispId (1)]
        bool Init (string sName, IntPtr hWnd, int nFpsNum, int nFpsDen);
        [DispId (2)]
        bool DeInit ();
        [DispId (3)]
        bool Load (string sFilename);
        [DispId (4)]
        bool Reset ();
        [DispId (5)]
        bool GetSize (ref int nWidth, ref int nHeight);
        [DispId (6)]
        void SetNotify (IntPtr hWndNotify, int nMessage);
        [DispId (7)]
        string GetStoryboard ();
        [DispId (8)]
        int StoryboardExist (string sName);
        [DispId (9)]
        bool TransitionIn ();
        [DispId (10)]
        bool TransitionOut ();
        [DispId (11)]
        bool TransitionTick ();
        [DispId (12)]
        bool IsTransitionStoped ();
        [DispId (13)]
        bool Play ();
        [DispId (14)]
        bool Stop ();
        [DispId (15)]
        int GetState ();
        [DispId (16)]
        string GetProps ();
        [DispId (17)]
        bool SetProps (string sJson);
    }
}
