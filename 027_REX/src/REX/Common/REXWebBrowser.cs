/*
 * Start creates a new thread whose only step is to post Browser.Navigate(URL) to the browser's UI
 * thread through BeginInvoke. Browser and URL must be set before Start is called.
 */
using System.Windows.Forms;
using System.Threading;

namespace REX.Common
{
	public class REXWebBrowser
	{
		public WebBrowser Browser = null;
		public string URL;
		public Thread ThreadRef;
		
		public REXWebBrowser()
		{
		}

		public void Start()
		{
			ThreadStart ThreadStartRef = new ThreadStart(this.StartThread);
			ThreadRef = new Thread(ThreadStartRef);

			ThreadRef.Start();
		}
		
		public void StartThread()
		{
			Browser.BeginInvoke(new MethodInvoker(delegate { Browser.Navigate(URL); }));
		}
	}
}
