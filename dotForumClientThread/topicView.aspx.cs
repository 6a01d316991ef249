/*
 * Lists a topic's threads in a paged DataGrid and lets the user pick another topic. A page change
 * stores the new index and calls bindData to rebind the grid. The dropdown's sorter command
 * reloads topicView.aspx with the chosen topic id in the query string.
 */
using System;
using System.Data.OleDb;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using dotForumIncludes;

namespace dotForumClientThread
{
	public partial class viewAllThreads : System.Web.UI.Page
	{
		//asp.net controls
		protected System.Web.UI.WebControls.DataGrid dotForumDisplay;
		protected System.Web.UI.WebControls.HyperLink startLink;  
		protected System.Web.UI.WebControls.Label topicName;
		protected System.Web.UI.HtmlControls.HtmlGenericControl messageCenter;

		//the dropdown lise for topics
		protected System.Web.UI.WebControls.DropDownList listTopics;

		//topic sorter button
		protected System.Web.UI.WebControls.Button sorter;
		protected System.Web.UI.WebControls.ImageButton deleter = new System.Web.UI.WebControls.ImageButton();

		//variables to be filled dynamically
		public dotForumIncludes.includeFunctions myIncludes = new dotForumIncludes.includeFunctions();
		/// <summary>
		/// Public title, description and keyword strings, so code outside the class, such as the
		/// page markup, can read them.
		/// </summary>
		public string pageTitle = " .: ELVONEX Asp.Net Forum 2004 :.: View Topics ";
		public string pageDesc = "ELVONEX Asp.Net Forum 2004"; 
		public string pageKeys = ".net, asp.net, asp, visual basic, microsoft, elvonex, programming, server, clr, net, discussion, forum, discussion board, free, source code, open source";
		public int thisTopicId;

		//paging datagrid
		public void dotForumDisplay_Paged(Object sender, DataGridPageChangedEventArgs e) 
		{
			// Without this assignment before bindData, the rebind would show the old page.
			dotForumDisplay.CurrentPageIndex = e.NewPageIndex;
			bindData();
		}

		//for the dropdownlist
		public void sorter_update(Object sender, CommandEventArgs e) 
		{
			// A selected value of 7 redirects to topicView.aspx?id=7.
			Response.Redirect("topicView.aspx?id=" + listTopics.SelectedItem.Value);
		}
	}
}
