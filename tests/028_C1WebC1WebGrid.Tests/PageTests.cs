/*
 * Starts the example site on a free local port and drives its grid through real HTTP requests,
 * checking the returned HTML after each step. Post sends back the hidden __VIEWSTATE and
 * __EVENTVALIDATION values from the last response with an event target, an argument and extra form
 * fields. It stores the reply as the new page, so each step depends on the one before. The test
 * covers grouping, paging, editing, sorting, deleting, selecting and saving and loading the
 * layout.
 */
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using Xunit;

namespace C1.Web.C1WebGrid.Tests
{
	public class PageTests
	{
		/// <summary>
		/// The cookie container keeps cookies the site sets across all the requests of the test.
		/// </summary>
		HttpClient client = new HttpClient(new HttpClientHandler { CookieContainer = new CookieContainer() });
		string url, page;

		/// <summary>
		/// fields is read as name, value pairs, so it needs an even length. A hidden field missing
		/// from the page is sent as an empty string, because a failed match has an empty group.
		/// </summary>
		string Post(string target, string argument, params string[] fields)
		{
			Dictionary<string, string> form = new Dictionary<string, string>();
			foreach (string name in new[] { "__VIEWSTATE", "__EVENTVALIDATION" })
				form[name] = Regex.Match(page, "id=\"" + name + "\" value=\"([^\"]*)\"").Groups[1].Value;
			form["__EVENTTARGET"] = target;
			form["__EVENTARGUMENT"] = argument;
			for (int i = 0; i < fields.Length; i += 2)
				form[fields[i]] = fields[i + 1];
			page = client.PostAsync(url, new FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result;
			return page;
		}

		[Fact]
		public void ExamplePageRunsTheGridJobsThroughPostBacks()
		{
			string site = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "site");
			Directory.CreateDirectory(Path.Combine(site, "bin"));
			// The site's bin folder gets the grid and editor assemblies from the test output so
			// the hosted pages can load them.
			foreach (string dll in new[] { "C1.Web.C1WebGrid.2.dll", "C1.Web.Editor.3.dll" })
				File.Copy(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, dll), Path.Combine(site, "bin", dll), true);
			TcpListener free = new TcpListener(IPAddress.Loopback, 0);
			free.Start();
			// Binding to port 0 makes the OS choose a free port. The listener is stopped at once
			// to release the port for the host.
			int port = ((IPEndPoint)free.LocalEndpoint).Port;
			free.Stop();
			WebHost.Server host = WebHost.Server.Start(site, port);
			try
			{
				url = "http://127.0.0.1:" + port + "/Default.aspx";
				page = client.GetStringAsync(url).Result;
				Assert.Contains("<span>Category: Drinks</span></td><td>9.50</td>", page);
				Assert.Contains("ScriptResource.axd", page);

				Post("", "", "Grid$EI", ";GH0-1=1");
				// Carriage returns are removed so the expected row markup matches whatever line
				// endings the server writes.
				Assert.Contains("<tr>\n<td>Drinks</td><td rowspan=\"2\">North</td>", page.Replace("\r", ""));
				Post("Grid", "Page$1");
				Assert.Contains("Default.aspx?id=6\">Soap</a>", page);
				Post("Grid", "Page$0");
				Assert.Contains("<tr>\n<td>Drinks</td>", page.Replace("\r", ""));

				Post("Grid", "Edit$1");
				// The row prefix is taken from the rendered name of NameBox, so the update below
				// can post that row's editor fields.
				string row = Regex.Match(page, "name=\"(Grid\\$ctl\\d+)\\$NameBox\"").Groups[1].Value;
				Post("Grid", "Update$1", row + "$NameBox", "Espresso", row + "$ctl02", "4.75", row + "$ctl00", "Drinks");
				Assert.Contains("<td>Espresso</td>", page);
				Assert.Contains("<td>4.75</td>", page);

				Post("Grid", "Sort$3:Price");
				// Newlines are removed so .* can match across rows.
				Assert.Matches("id=3\">Juice.*id=1\">Tea.*id=4\">Bread", page.Replace("\n", ""));
				Post("Grid", "Delete$0");
				Assert.DoesNotContain("Juice", page);
				Post("Grid", "Select$0");
				Assert.Contains("background-color:Yellow", page);

				// Save and Load are submit buttons, posted by name and value with no event target.
				Post("", "", "Save", "Save layout");
				Assert.Contains("<DataFormatString>{0:0.00}</DataFormatString>", File.ReadAllText(Path.Combine(site, "layout.xml")));
				Post("", "", "Load", "Load layout");
				Assert.Contains("<span>Category: Drinks</span>", page);
				Assert.Contains("<td>Espresso</td>", page);
			}
			finally
			{
				// The host is stopped even when an assertion fails.
				host.Stop();
			}
		}
	}
}
