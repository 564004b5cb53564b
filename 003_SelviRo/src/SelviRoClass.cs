using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using D2DEngine;
using GraphicsEngine;
using Newtonsoft.Json;

namespace SelviRo
{
	/// <summary>
	/// Plays a GT title (.gtxml or .gtzip) for a host over the engine. Storyboards are named as the
	/// engine prints its event items ("TransitionIn", "DataChangeIn (Title.Text)"); props are the
	/// title's data items as a JSON array of {Type, Name, Text}. State changes are posted as the XAML
	/// sibling posts them: 51 when a storyboard starts, 52 when it has stopped.
	/// </summary>
	[ComVisible(true)]
	[Guid("DF51ACA8-997B-4FA4-A546-708C68069C2D")]
	public class SelviRoClass : ISelviRo
	{
		public enum StoryBoardState
		{
			Free = 50,
			Playing = 51,
			Stoped = 52
		};

		private class Prop
		{
			public string Type;
			public string Name;
			public string Text;
		}

		[DllImport("User32.dll")]
		private static extern int PostMessage(IntPtr hWnd, int Msg, int wParam, int lParam);

		private readonly object m_Lock = new object();
		private string m_sFilename;
		private IntPtr m_hWndNotify = IntPtr.Zero;
		private int m_nMessage = 0x0400;
		private GraphicsFactory m_Factory;
		private GraphicsInstance m_Instance;
		// The rendered frames. ShareMemory.dll, which would carry them to the host, is Windows-only.
		private GraphicsMemoryDestination m_Frames;
		private GraphicsTimeline m_Timeline;
		private StoryBoardState m_sbState = StoryBoardState.Free;

		public bool Init(string sName, IntPtr hWnd, int nFpsNum, int nFpsDen)
		{
			// sName names the host's shared memory, which only the Windows ShareMemory.dll opens:
			// the frames stay in m_Frames.
			DeInit();
			m_Factory = new D2DFactory(nFpsNum, nFpsDen);
			return true;
		}

		public bool DeInit()
		{
			Close();
			if (m_Factory != null)
			{
				m_Factory.Dispose();
				m_Factory = null;
			}
			return true;
		}

		public bool Load(string sFilename)
		{
			if (m_Factory == null)
				return false;
			Close();
			try
			{
				m_Instance = m_Factory.OpenInstance(sFilename);
			}
			catch (Exception)
			{
				return false;
			}
			m_sFilename = sFilename;
			m_Frames = new GraphicsMemoryDestination(m_Factory.Device);
			m_Instance.AddDestination(m_Frames);
			m_Instance.Composition.TimelinesCompleted += Composition_TimelinesCompleted;
			return true;
		}

		public bool Reset()
		{
			if (m_Instance == null)
				return false;
			string props = GetProps();
			return Load(m_sFilename) && SetProps(props);
		}

		public bool GetSize(ref int nWidth, ref int nHeight)
		{
			if (m_Instance == null)
				return false;
			nWidth = m_Instance.Size.Width;
			nHeight = m_Instance.Size.Height;
			return true;
		}

		public void SetNotify(IntPtr hWndNotify, int nMessage)
		{
			m_hWndNotify = hWndNotify;
			m_nMessage = nMessage;
		}

		public string GetStoryboard()
		{
			if (m_Instance == null)
				return "";
			return JsonConvert.SerializeObject(Storyboards().Select(NameOf));
		}

		public int StoryboardExist(string sName)
		{
			return Find(sName) != null ? 1 : 0;
		}

		public bool TransitionIn()
		{
			return BeginStoryboard(GraphicsEventType.TransitionIn.ToString());
		}

		public bool TransitionOut()
		{
			return BeginStoryboard(GraphicsEventType.TransitionOut.ToString());
		}

		public bool TransitionTick()
		{
			return BeginStoryboard(GraphicsEventType.Continuous.ToString());
		}

		/// <summary>
		/// The engine counts a timeline holding its last values as done, as here.
		/// </summary>
		public bool IsTransitionStoped()
		{
			var t = m_Timeline;
			return t == null || t.StoppedOrHolding;
		}

		public bool Play()
		{
			if (m_Instance == null)
				return false;
			m_Instance.Composition.GetClock().Play();
			return true;
		}

		public bool Stop()
		{
			if (m_Instance == null)
				return false;
			m_Instance.Composition.GetClock().Pause();
			return true;
		}

		/// <summary>
		/// 1 while the clock runs the last storyboard begun, else 0.
		/// </summary>
		public int GetState()
		{
			return m_Instance != null && m_Instance.Composition.GetClock().Running && !IsTransitionStoped() ? 1 : 0;
		}

		public string GetProps()
		{
			if (m_Instance == null)
				return "";
			var data = m_Instance.Composition.GetData();
			return JsonConvert.SerializeObject(data.GetNames().Select(data.GetItem)
				.Select(i => new Prop { Type = i.Type.ToString(), Name = i.Name, Text = i.Value }));
		}

		/// <summary>
		/// All values change in one update, so the title's data-change storyboards play once. Names
		/// that match no data item are passed over.
		/// </summary>
		public bool SetProps(string sJson)
		{
			if (m_Instance == null)
				return false;
			List<Prop> props;
			try
			{
				props = JsonConvert.DeserializeObject<List<Prop>>(sJson);
			}
			catch (JsonException)
			{
				return false;
			}
			if (props == null)
				return false;
			var data = m_Instance.Composition.GetData();
			data.BeginUpdate();
			foreach (var p in props)
			{
				var item = data.GetItem(p.Name);
				if (item != null)
					item.Value = p.Text;
			}
			data.EndUpdate();
			return true;
		}

		/// <summary>
		/// A name that no storyboard with animations has posts 52 and returns false.
		/// </summary>
		public bool BeginStoryboard(string sName)
		{
			if (m_Instance == null)
				return false;
			lock (m_Lock)
			{
				var s = Find(sName);
				if (s == null)
				{
					m_Timeline = null;
					SetState(StoryBoardState.Stoped);
					return false;
				}
				m_Timeline = m_Instance.Composition.BeginStoryboard(s.Type, s.DataName);
				SetState(StoryBoardState.Playing);
				return true;
			}
		}

		public bool EndStoryboard()
		{
			if (m_Instance == null)
				return false;
			m_Instance.Composition.EndStoryboard();
			CheckStopped();
			return true;
		}

		private void Close()
		{
			if (m_Instance != null)
			{
				m_Instance.Composition.TimelinesCompleted -= Composition_TimelinesCompleted;
				m_Instance.Dispose();
				m_Instance = null;
			}
			if (m_Frames != null)
			{
				m_Frames.Dispose();
				m_Frames = null;
			}
			m_Timeline = null;
		}

		private IEnumerable<GraphicsStoryboard> Storyboards()
		{
			return m_Instance.Composition.GetAllStoryboards().Where(s => s.Type != GraphicsEventType.None && s.HasAnimations());
		}

		private static string NameOf(GraphicsStoryboard s)
		{
			return new GraphicsEventItem(s.Type, s.DataName).ToString();
		}

		private GraphicsStoryboard Find(string sName)
		{
			return m_Instance == null ? null : Storyboards().FirstOrDefault(s => NameOf(s) == sName);
		}

		private void SetState(StoryBoardState state)
		{
			m_sbState = state;
			// Zero means no host window, so nothing is posted.
			if (m_hWndNotify != IntPtr.Zero)
				PostMessage(m_hWndNotify, m_nMessage, 0, (int)state);
		}

		private void CheckStopped()
		{
			lock (m_Lock)
			{
				if (m_sbState == StoryBoardState.Playing && IsTransitionStoped())
					SetState(StoryBoardState.Stoped);
			}
		}

		// Raised on the render thread when the composition's timeline stops or holds.
		private void Composition_TimelinesCompleted(object sender, EventArgs e)
		{
			CheckStopped();
		}
	}
}
