/*
 * Progress bar that mirrors its value and state onto the taskbar button of the form set as its
 * container, through Windows7Taskbar. Mirroring runs only while kRun is set and a container is
 * known, and each setter and step method pushes its change after updating the bar. If the
 * container is still hidden when it is set, the first push waits for the container's Shown event.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuataRo.Controls;

[ToolboxBitmap(typeof(ProgressBar))]
public sealed class ProgressBarPanel : ProgressBar
{
	private bool kRun;

	private ContainerControl kControl;

	private ProgressIndicatorMode kState = ProgressIndicatorMode.Normal;

	public ProgressBarPanel()
	{
	}

	public ProgressBarPanel(ContainerControl control)
	{
		SetContainerControl(control);
	}

	public ContainerControl GetContainerControl()
	{
		ProgressBarPanel progressBar = this;
		ContainerControl result = default;
		result = progressBar.kControl;
		return result;
	}

	public void SetContainerControl(ContainerControl control)
	{
		kControl = control;
		// A hidden container must be a Form, because it is cast to Form to attach the Shown
		// handler.
		if (kControl != null && !kControl.Visible)
		{
			((Form)kControl).Shown += Shown;
		}
	}

	public override ISite Site
	{
		set
		{
			System.ComponentModel.Design.IDesignerHost designerHost = default;
			base.Site = value;
			if (value == null)
			{
				return;
			}
			designerHost = value.GetService(typeof(System.ComponentModel.Design.IDesignerHost)) as System.ComponentModel.Design.IDesignerHost;
			if (designerHost == null)
			{
				return;
			}
			// At design time the container becomes the root component being designed, if that root
			// is a ContainerControl.
			SetContainerControl(designerHost.RootComponent as ContainerControl);
		}
	}

	private void Shown(object sender, System.EventArgs e)
	{
		// Pushes any pending taskbar state once the form shows, then detaches, so it runs only for
		// the first showing.
		if (kRun)
		{
			if (Style != ProgressBarStyle.Marquee)
			{
				UpdateValue();
			}
			UpdateProgressState();
		}
		((Form)kControl).Shown -= Shown;
	}

	public bool IsTaskbarProgressEnabled()
	{
		ProgressBarPanel progressBar = this;
		bool result = default;
		result = progressBar.kRun;
		return result;
	}

	public void SetTaskbarProgressEnabled(bool run)
	{
		if (kRun != run)
		{
			kRun = run;
			if (kControl != null)
			{
				if (Style != ProgressBarStyle.Marquee)
				{
					UpdateValue();
				}
				UpdateProgressState();
			}
		}
	}

	public int GetProgressValue()
	{
		int result = default;
		result = Value;
		return result;
	}

	public void SetProgressValue(int value)
	{
		Value = value;
		UpdateValue();
	}

	public ProgressBarStyle GetProgressBarStyle()
	{
		ProgressBarStyle result = default;
		result = Style;
		return result;
	}

	public void SetProgressBarStyle(ProgressBarStyle value)
	{
		Style = value;
		if (kRun)
		{
			if (kControl != null)
			{
				UpdateProgressState();
			}
		}
	}

	public ProgressIndicatorMode GetProgressIndicatorMode()
	{
		ProgressBarPanel progressBar = this;
		ProgressIndicatorMode result = default;
		result = progressBar.kState;
		return result;
	}

	public void SetProgressIndicatorMode(ProgressIndicatorMode state)
	{
		kState = state;
		// A marquee bar is first switched to Blocks, and SetProgressBarStyle then refreshes the
		// taskbar state when enabled, so in that case only the value is pushed afterward.
		bool flag = GetProgressBarStyle() == ProgressBarStyle.Marquee;
		if (flag)
		{
			SetProgressBarStyle(ProgressBarStyle.Blocks);
		}
		Windows7Taskbar.SendMessage(Handle, 1040, (int)state, 0);
		if (flag)
		{
			UpdateValue();
		}
		else
		{
			UpdateProgressState();
		}
	}

	public void Advance(int value)
	{
		Increment(value);
		UpdateValue();
	}

	public void StepForward()
	{
		PerformStep();
		UpdateValue();
	}

	private void UpdateValue()
	{
		if (kRun && kControl != null)
		{
			// The value is sent relative to Minimum: with Minimum 10, Maximum 110 and Value 35,
			// the taskbar gets 25 of 100.
			ulong maximum = (ulong)(Maximum - Minimum);
			ulong value = (ulong)(GetProgressValue() - Minimum);
			Windows7Taskbar.SetProgressValue(kControl.Handle, value, maximum);
		}
	}

	private void UpdateProgressState()
	{
		if (kControl == null)
		{
			return;
		}
		// The checks run in order, so disabled wins over marquee, marquee over Error and Error
		// over Paused; any other case stays Normal.
		TaskbarProgressState state = TaskbarProgressState.Normal;
		if (!kRun)
		{
			state = TaskbarProgressState.None;
		}
		else if (GetProgressBarStyle() == ProgressBarStyle.Marquee)
		{
			state = TaskbarProgressState.Indeterminate;
		}
		else if (kState == ProgressIndicatorMode.Error)
		{
			state = TaskbarProgressState.Error;
		}
		else if (kState == ProgressIndicatorMode.Paused)
		{
			state = TaskbarProgressState.Paused;
		}
		Windows7Taskbar.SetProgressState(kControl.Handle, state);
	}
}
