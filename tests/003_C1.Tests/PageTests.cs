/*
 * Integration tests for the spell-checker library: one asks the license validator about a remote
 * and a local request without a license and checks the usage entry in the registry; the other
 * serves a site folder with WebHost on a free loopback port, loads the example page and posts a
 * client callback to it.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Web;
using Microsoft.Win32;
using Xunit;

namespace C1.Web.Editor.Tests
{
	public class PageTests
	{
		[Fact]
		public void UnlicensedCopyRunsInEvaluationAndLocalRequestsAreBlocked()
		{
			HttpContext remote = new HttpContext(new HttpRequest("", "http://127.0.0.1/Default.aspx", ""), new HttpResponse(TextWriter.Null));
			LicenseResult result = LicenseValidator.GetLicense(typeof(SpellCheckerControl), remote);
			Assert.False(result.IsValid());
			Assert.True(result.GetIsEvaluation());
			Assert.False(result.GetIsBlocked());
			Assert.Equal(0, result.GetUsageDays());
			// The usage value is named by the hash code of the control's type name, written out in
			// decimal.
			string valueName = typeof(SpellCheckerControl).ToString().GetHashCode().ToString();
			Assert.NotNull(Registry.CurrentUser.OpenSubKey("Software\\VelteNor\\UsageData").GetValue(valueName));

			HttpContext local = new HttpContext(new HttpRequest("", "http://localhost/Default.aspx", ""), new HttpResponse(TextWriter.Null));
			result = LicenseValidator.GetLicense(typeof(SpellCheckerControl), local);
			Assert.False(result.IsValid());
			Assert.True(result.GetIsBlocked());
		}

		[Fact]
		public void ExamplePageAnswersTheCheckTextCallback()
		{
			string site = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "site");
			Directory.CreateDirectory(Path.Combine(site, "bin"));
			File.Copy(typeof(C1SpellChecker).Assembly.Location, Path.Combine(site, "bin", "C1.Web.Editor.3.dll"), true);
			TcpListener free = new TcpListener(IPAddress.Loopback, 0);
			free.Start();
			// Binding port 0 lets the system pick a free port, which is released right away so
			// that WebHost can listen on it.
			int port = ((IPEndPoint)free.LocalEndpoint).Port;
			free.Stop();
			WebHost.Server host = WebHost.Server.Start(site, port);
			try
			{
				WebClient client = new WebClient();
				string url = "http://127.0.0.1:" + port + "/Default.aspx";
				string page = client.DownloadString(url);
				Assert.Contains("Spell Checker", page);
				Assert.Contains("C1.JS.WebEditor.C1WebSpellChecker", page);

				NameValueCollection form = new NameValueCollection();
				// The posted form sends the page's view state back, read from its hidden field.
				form["__VIEWSTATE"] = Regex.Match(page, "id=\"__VIEWSTATE\" value=\"([^\"]*)\"").Groups[1].Value;
				form["__CALLBACKID"] = "SpellChecker";
				form["__CALLBACKPARAM"] = "CheckText|" + Uri.EscapeDataString("This is a tset of the the cat");
				string answer = client.Encoding.GetString(client.UploadValues(url, form));
				// Offsets count from zero and the end is exclusive: in "This is a tset of the the
				// cat", 'tset' spans 10 to 14, and the second 'the', which repeats the word before
				// it, spans 22 to 25.
				Assert.StartsWith("0|[{type_name:'word_error',duplicate:false,start:10,end:14,length:4,text:'tset',suggestions:['test',", answer);
				Assert.Contains("{type_name:'word_error',duplicate:true,start:22,end:25,length:3,text:'the',", answer);
			}
			finally
			{
				host.Stop();
			}
		}
	}
}
