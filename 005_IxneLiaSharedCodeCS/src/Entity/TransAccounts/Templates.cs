/*
 * Keeps an account's template folder in step with the server and lists the templates found in it.
 * Templates holds the folder path, the owning account and the default and last-used template
 * names, and GetList builds an AsynchRequestHandlerGetTemplates bound to it. While the cached
 * remote list is not initialized, that request's DoCall downloads each server template missing
 * locally. It raises Update to ask before replacing one whose MD5 differs, then stores the server
 * list keyed by filename. Every run then sets Result from the .dot files on disk, and
 * TemplateEventArgs carries progress and the replace question to handlers.
 */
using System;
using System.Collections;
using System.IO;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Exceptions.WebService;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;


namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
	/// <summary>
	/// Indicates an event related to the process of updating
	/// templates from the server.
	/// This is used to communicate to the client-application
	/// about which file is being downloaded, and also when.
	/// the local version and server version differ.
	/// </summary>
	public class TemplateEventArgs : System.EventArgs
	{
		/// <summary>
		/// Stay -1 until DoCall fills them; currentTemplate counts from 1 and quantityOfTemplates
		/// is the length of the full server list.
		/// </summary>
		internal int currentTemplate = -1;
		internal int quantityOfTemplates = -1;
		internal string filename = "";

		/// <summary>
		/// When Update is raised with ConfirmReplace true, a handler must set
		/// ConfirmReplaceResponse during that call; DoCall reads it as soon as the handler returns
		/// and replaces the file only when it is true.
		/// </summary>
		private bool confirmReplace=false;
		private bool confirmReplaceResponse;


		public bool ConfirmReplace
		{
			get { return confirmReplace; }
			set { confirmReplace = value; }
		}

		public bool ConfirmReplaceResponse
		{
			get { return confirmReplaceResponse; }
			set { confirmReplaceResponse = value; }
		}

		public int CurrentTemplate
		{
			get { return currentTemplate; }
		}

		public int QuantityOfTemplates
		{
			get { return quantityOfTemplates; }
		}

		public string Filename
		{
			get { return filename; }
		}		
	}

	/// <summary>
	/// Tries to download new copy of template, if
	/// template hashes are different, overwriting local
	/// equivalent.
	/// This class wraps the local directory on the GUI-side.
	/// Directory path must be calculated, before the call to 
	/// GetRemoteList is invoked.
	/// </summary>
	public class Templates : LazyLoadedList
	{
		internal SuperTransAccount transAccount;

		internal string templateDirectory;
		internal string lastUsedTemplateFilename;
		private string defaultTemplateFilename;
		public SuperTransAccount TransAccount
		{
			get { return transAccount; }
			set { transAccount = value; }
		}

		public string TemplateDirectory
		{
			get { return templateDirectory; }
			set { templateDirectory = value; }
		}

		public string SuggestedTemplateFilename
		{
			// An empty default name is not null, so it is still returned ahead of the last-used
			// name.
			get 
			{ 
				// can return null if there was no defaultTemplateFilename,
				// and no history of lastUsedTemplateFilename
				if (defaultTemplateFilename != null)
                    return defaultTemplateFilename;
				else if (lastUsedTemplateFilename != null)
					return lastUsedTemplateFilename;
				else
					return null;
			}
		}

		public string LastUsedTemplateFilename
		{
			get { return lastUsedTemplateFilename; }
			set { lastUsedTemplateFilename = value; }
		}

		public string DefaultTemplateFilename
		{
			get { return defaultTemplateFilename; }
			set { defaultTemplateFilename = value; }
		}

		public override void ResetRemoteList()
		{
			remoteList = null;
		}

		/// <summary>
		/// Returns the request without running it. It uses the shared transWrapper from
		/// TransAccountManager and reads TemplateDirectory and TransAccount from this object when
		/// it runs, so both must be set first.
		/// </summary>
		public override AsynchRequestHandler GetList()
		{
			AsynchRequestHandlerGetTemplates request;
			request = new AsynchRequestHandlerGetTemplates();
			request.TransWrapper = Managers.TransAccountManager.transWrapper;
			request.Templates = this;
			return request;
		}
	}
	
	public class AsynchRequestHandlerGetTemplates : AsynchRequestHandler
	{
		/// <summary>
		/// The list of templates found in the local template directory. 
		/// </summary>

		public System.Collections.ArrayList Result;
		public Templates Templates;

		public delegate void UpdateEventHandler( 
			 object sender
			,TemplateEventArgs e
			);
		
		public event UpdateEventHandler Update;
		
		protected virtual void OnUpdate(TemplateEventArgs e)
		{
			if (Update != null)
				Update(this,e);
		}

		private static bool IsInsideFolder(string folder, string path)
		{
			// The root gets exactly one trailing separator so a sibling sharing its prefix, e.g.
			// C:\t2x against C:\t2, is not taken as inside; case is ignored.
			string root = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
			return Path.GetFullPath(path).StartsWith(root, StringComparison.OrdinalIgnoreCase);
		}

		private ArrayList GetTemplateFileNames(string templateFolder)
		{
			ArrayList fileNames = new ArrayList();
			Template template;
			foreach(String filename in Directory.GetFiles(templateFolder,"*.dot"))
			{
				if (! Path.GetFileName(filename).StartsWith("~")) // resist word temp files
				{
					template = new Template();
					template.filename = filename;
					fileNames.Add(
						template
					);
				}
			}
			return fileNames;
		}

		public override void DoCall()
		{			
			if (! this.Templates.IsRemoteListInitialized)
			{
				ArrayList myList = new System.Collections.ArrayList();
				TemplateEventArgs templateEventArgs;
				// A blank directory throws before any server call; a missing one is created.
				if (Templates.TemplateDirectory == null || Templates.TemplateDirectory == "") 
					throw new System.ApplicationException("Templates.TemplateDirectory cannot be blank.");
				if (! Directory.Exists(Templates.TemplateDirectory)) 
					Directory.CreateDirectory(Templates.TemplateDirectory);
				Template[] remoteTemplates = TransWrapper.getTemplates(Templates.TransAccount.TransAccount.name,false);
				int progress = 0;
				foreach (Template remoteTemplate in remoteTemplates)
				{						
					if (IsCancelled) 
					{
						throw new RequestCancelledException();
					}
					// Path.Combine returns the second part unchanged when it is rooted, and ".."
					// parts resolve outward, so the check below keeps server-supplied names inside
					// the folder.
					String path = Path.Combine(
						Templates.TemplateDirectory
						,remoteTemplate.filename
					);
					if (! IsInsideFolder(Templates.TemplateDirectory, path))
					{
						Log.logEvent("Template filename outside the template directory: " + remoteTemplate.filename);
						// Skipped entries do not advance progress and are left out of the cached
						// list, so currentTemplate can finish below quantityOfTemplates.
						continue;
					}
					
					templateEventArgs = new TemplateEventArgs();
					progress++;
					templateEventArgs.currentTemplate = progress;
					templateEventArgs.quantityOfTemplates = remoteTemplates.Length;
					templateEventArgs.ConfirmReplace = false;
					templateEventArgs.filename = remoteTemplate.filename;
						
					if (! File.Exists(path)) // doesn't exist locally
					{
						OnUpdate(templateEventArgs);
						Template tempFileInfo = TransWrapper.getTemplate(Templates.TransAccount.TransAccount.name, remoteTemplate.filename,true);
						byte[] fileStream = tempFileInfo.bytes;
						FileUtil.WriteFile(ref path,ref fileStream);						
					}
					else
					{						
						try
						{
							String localHash = FileUtil.GetFileHashMD5(path);
							// Hex case from either side does not matter, since both hashes are
							// upper-cased.
							if (localHash.ToUpper() != remoteTemplate.hashCode.ToUpper())
							{
								templateEventArgs.ConfirmReplace = true;
								OnUpdate(templateEventArgs);
								bool replaceConfirmed = templateEventArgs.ConfirmReplaceResponse;
								templateEventArgs.ConfirmReplace = false;
								if (replaceConfirmed)
								{
									Template tempFileInfo = TransWrapper.getTemplate(Templates.TransAccount.TransAccount.name, remoteTemplate.filename,true);
									byte[] fileStream = tempFileInfo.bytes;
									FileUtil.WriteFile(ref path,ref fileStream);
								}
							}
						}
						catch (IOException e)
						{
							// The template is still added to the cached list after a logged
							// IOException.
							Log.logEvent(e.ToString());						
						}	
						finally
						{
							// This fires a second Update: ConfirmReplace is false here, whether
							// the user confirmed or declined the replacement.
							OnUpdate(templateEventArgs);											
						}
					}
					myList.Add(remoteTemplate);							
				}
				// The cache is replaced only after the loop ends; a cancellation or other
				// exception leaves the earlier state and sets no Result.
				this.Templates.remoteList = new IxneLia.SharedCodeCS.Util.KeyedList();
				foreach (Template t in myList) 
					this.Templates.remoteList.Add(t.filename,t);
			
			}
			// Result comes from disk, so it also lists local .dot files the server did not send.
			Result = GetTemplateFileNames(this.Templates.TemplateDirectory);		
		}
	}
}
