/*
 * Every 60 seconds, a timer scans the running processes for names starting with the prefixes in
 * the list. It raises the event when a prefix has more instances than at the last scan, or the
 * same count under a different process id. The constructor takes a first scan so that later ticks
 * compare against it.
 */
using System.Timers;
using System.Runtime.CompilerServices;
using System;
using System.Diagnostics;
using System.Collections;

namespace Com.FenneLia
{
	public delegate void ClipboardChainDestroyedGuardDelegate();
	
	public class ClipboardChainDestroyedGuard
	{
		private class TroublesomeProcess
		{
			public String name;
			public int runningInstances = 0;
			public int pid = 0;
			
			public TroublesomeProcess(String name)
			{
				this.name = name;
			}
		}
		
		private const int CHECK_SPAN_MILISECONDS = 60000;
		
		private System.Timers.Timer timer;
		private System.DateTime lastProcessCheck = DateTime.Now;
		private ClipboardChainDestroyedGuardDelegate ev;
		
		private String[] troublesomeProcessesNames = new String[] { "wmplayer", "soffice" };
		private ArrayList troublesomeProcesses = new ArrayList();
		
		public ClipboardChainDestroyedGuard()
		{
			this.timer = new System.Timers.Timer(CHECK_SPAN_MILISECONDS);
			this.timer.Elapsed += new ElapsedEventHandler(OnTimerElapsed);
			this.timer.AutoReset = true;
			this.timer.Start();
			
			foreach(String n in this.troublesomeProcessesNames)
			{
				this.troublesomeProcesses.Add(new TroublesomeProcess(n));
			}
			
			// The result is discarded; this scan only records the baseline counts and ids.
			this.ThereIsNewTroublesomeProcess();
		}
		
		private bool ThereIsNewTroublesomeProcess()
		{
			int prevRunningInstances;
			int prevPid;
			foreach(TroublesomeProcess tp in this.troublesomeProcesses)
			{
				prevRunningInstances = tp.runningInstances;
				prevPid = tp.pid;
				tp.runningInstances = 0;
				
				foreach(Process p in Process.GetProcesses())
				{
					if(p.ProcessName.StartsWith(tp.name))
					{
						tp.runningInstances++;
						// Ends as the id of the last match in enumeration order.
						tp.pid = p.Id;
					}
				}
				
				// For example, two instances before and two now with a different last id returns
				// true, while a drop from two to one returns false.
				if(tp.runningInstances > prevRunningInstances ||
				   (tp.runningInstances == prevRunningInstances && tp.pid != prevPid))
				{
					// The early return leaves later entries at their old counts until a later scan
					// reaches them.
					return true;
				}
			}
			
			return false;
		}

		private void OnTimerElapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			// With no subscribers, the scan is skipped, so the stored counts stay unchanged.
			if(this.ev != null && this.ThereIsNewTroublesomeProcess())
			{
				this.ev();
			}
		}
		
		public event ClipboardChainDestroyedGuardDelegate OnClipboardChainDestroyedBug
		{
			[MethodImpl(MethodImplOptions.Synchronized)] add { this.ev += value; }
			[MethodImpl(MethodImplOptions.Synchronized)] remove { this.ev -= value; }
		}
	}
}
