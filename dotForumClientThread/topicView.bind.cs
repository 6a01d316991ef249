/*
 * Shows the threads of one forum topic. Page_Load reads the topic id on every request; only on the
 * first load does it fill the topic dropdown, select and name the current topic, set the
 * new-thread link and call bindData. Each query gets a new connection from connect and is read
 * into a DataSet by fill.
 */
using System;
using System.Configuration;
using System.Data;
using System.Data.OleDb;

namespace dotForumClientThread
{
	public partial class viewAllThreads
	{
		public void Page_Load(Object sender, EventArgs e)
		{
			// paging and sorter_update read the topic on every request
			thisTopicId = Convert.ToInt32(Request.QueryString["id"]);
			if (!Page.IsPostBack)
			{
				listTopics.DataSource = fill(new OleDbCommand("SELECT bcId, bcTitle FROM forumTopics ORDER BY bcOrder", connect()));
				listTopics.DataBind();
				// An id not in the list makes FindByValue give null and IndexOf -1, which clears
				// the selection and leaves topicName unchanged.
				listTopics.SelectedIndex = listTopics.Items.IndexOf(listTopics.Items.FindByValue(thisTopicId.ToString()));
				if (listTopics.SelectedItem != null)
					topicName.Text = listTopics.SelectedItem.Text;
				startLink.NavigateUrl = "start-thread.aspx?id=" + thisTopicId;
				bindData();
			}
		}

		//the threads of this topic, newest first
		public void bindData()
		{
			OleDbCommand threadsCommand = new OleDbCommand("SELECT psId, psName, psSubject, psDate, psViews FROM forumThreads WHERE psRelTopId = 0 AND psRelBcId = ? ORDER BY psDate DESC", connect());
			threadsCommand.Parameters.AddWithValue("?", thisTopicId);
			DataSet threadsDataset = fill(threadsCommand);
			dotForumDisplay.DataSource = threadsDataset;
			dotForumDisplay.DataBind();

			// the pager shows only from a full page on
			if (threadsDataset.Tables[0].Rows.Count < dotForumDisplay.PageSize)
				dotForumDisplay.PagerStyle.Visible = false;
			// With no rows the grid is hidden and a message is shown instead; with PageSize 10 and
			// 4 rows, only the pager is hidden.
			if (threadsDataset.Tables[0].Rows.Count < 1)
			{
				dotForumDisplay.Visible = false;
				messageCenter.InnerHtml = "<p>There currently are no Threads in this Topic.";
			}
		}

		OleDbConnection connect()
		{
			return new OleDbConnection(ConfigurationSettings.AppSettings["forumDSN"]);
		}

		DataSet fill(OleDbCommand command)
		{
			OleDbDataAdapter adapter = new OleDbDataAdapter();
			adapter.SelectCommand = command;
			DataSet dataset = new DataSet();
			adapter.Fill(dataset);
			return dataset;
		}
	}
}
