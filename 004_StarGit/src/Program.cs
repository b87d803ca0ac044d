/*
 * Console tool that syncs one GitLab branch into a local folder. Main reads the command-line
 * options, fills in defaults, checks them and checks for a connection, then starts getRepo.
 * getRepo is async void, so Main cannot await it; Main polls the shared volatile _exit flag until
 * getRepo sets it. getRepo compares the newest commit id with the one saved in commit_id.txt under
 * the output folder. Only when they differ does it write every directory and file of the branch to
 * disk, then save the new id.
 */
using NGitLab;
using NGitLab.Models;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace StarGit
{
  class Program
  {
    /// <summary>
    /// Stored directly in the output root, so the saved version travels with the downloaded files.
    /// </summary>
    private const string COMMIT_ID = "commit_id.txt";

    /// <summary>
    /// Returns true when Windows reports a connection; the flags written to Description are ignored
    /// by the caller.
    /// </summary>
    [DllImport("wininet.dll")]
    private extern static bool InternetGetConnectedState(out int Description, int ReservedValue);

    /// <summary>
    /// Written by getRepo, possibly after an await on another thread, and read by Main's polling
    /// loop; volatile makes sure the loop sees the change.
    /// </summary>
    static volatile bool _exit = false;
    static string _url = null;
    static string _token = null;
    static string _output = null;
    static string _project = null;
    static string _branch = null;
    /// <summary>
    /// Milliseconds to pause before exiting so console output can be read; the delay= option can
    /// change it.
    /// </summary>
    static int _delay = 5000;

    /// <summary>
    /// The steps must run in this order: validateSettings relies on setDefaults having filled the
    /// URL and output, and getRepo relies on both.
    /// </summary>
    static void Main(string[] args)
    {
      AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;

      try
      {
        showHeader();
        parseArgs(args);
        setDefaults();

        // validate
        if (!validateSettings())
        {
          showUsage();
          System.Threading.Thread.Sleep(_delay);
          return;
        }

        // Check for the internet
        if (!isConnectedToInternet())
        {
          consoleMessage("No internet connection");
          System.Threading.Thread.Sleep(_delay);
          return;
        }

        // getRepo runs on this thread until its first await that does not finish at once, then
        // returns here; the up-to-date case sets _exit before returning.
        getRepo();

        // wait for exit
        while (!_exit)
        {
          System.Threading.Thread.Sleep(10);
        }

        consoleMessage("Done!");
      }
      catch (Exception ex)
      {
        consoleMessage("Fatal Exception: " + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace);
      }

      System.Threading.Thread.Sleep(_delay);
    }

    /// <summary>
    /// Reports exceptions that escape Main's try, for example from getRepo's continuations; the
    /// empty catch keeps the handler itself from throwing.
    /// </summary>
    private static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
    {
      try
      {
        Exception ex = (Exception)e.ExceptionObject;
        consoleMessage("Fatal Exception: " + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace);
      }
      catch
      {
      }
    }

    /// <summary>
    /// Splits each argument at its first '=' and matches the name case-insensitively, so
    /// "Branch=dev" sets _branch. Arguments with no '=' or with '=' first are skipped silently. A
    /// later duplicate overrides an earlier one.
    /// </summary>
    private static void parseArgs(string[] args)
    {
      foreach (string arg in args)
      {
        int i = arg.IndexOf('=');
        if (i > 0)
        {
          string name = arg.Substring(0, i);
          string value = arg.Substring(i + 1, arg.Length - i - 1);

          switch (name.ToUpperInvariant())
          {
            case "URL":
              _url = value;
              continue;

            case "TOKEN":
              _token = value;
              continue;

            case "OUTPUT":
              _output = value;
              continue;

            case "PROJECT":
              _project = value;
              continue;

            case "BRANCH":
              _branch = value;
              continue;

            case "DELAY":
              Int32 delay;
              // A non-numeric value such as "delay=abc" leaves _delay at 5000.
              if (!Int32.TryParse(value, out delay)) continue;
              _delay = delay;
              continue;
          }

          consoleMessage("Unknown parameter: " + name);
        }
      }
    }

    private static void setDefaults()
    {
      // Empty values like "url=" count as unset and get the default.
      if (string.IsNullOrEmpty(_url))
      {
        _url = "https://git.dalveno.example";
        consoleMessage("Using default URL: " + _url);
      }

      if (string.IsNullOrEmpty(_output))
      {
        _output = Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath);
        consoleMessage("Using application path: " + _output);
      }

      if (string.IsNullOrEmpty(_branch))
      {
        _branch = "master";
        consoleMessage("Using default branch: " + _branch);
      }
    }

    private static bool isConnectedToInternet()
    {
      int desc;
      return InternetGetConnectedState(out desc, 0);
    }

    private static bool validateSettings()
    {
      if (string.IsNullOrEmpty(_url))
      {
        consoleMessage("No URL specified");
        return false;
      }

      if (_url.ToLowerInvariant().StartsWith("http://"))
      {
        consoleMessage("Insecure URL specified - use https");
        return false;
      }

      if (!_url.ToLowerInvariant().StartsWith("https://"))
      {
        consoleMessage("Invalid URL specified");
        return false;
      }

      if (string.IsNullOrEmpty(_token))
      {
        consoleMessage("No authentication token specified");
        return false;
      }

      if (string.IsNullOrEmpty(_project))
      {
        consoleMessage("No project specified");
        return false;
      }

      consoleMessage("Using:" 
        + "\tURL=" + _url
        + "\n\tProject=" + _project
        + "\n\tbranch=" + _branch
        + "\n\toutput=" + _output);

      return true;
    }

    /// <summary>
    /// Sets _exit on every exit path, including the catch, so Main's wait loop always ends.
    /// </summary>
    private async static void getRepo()
    {
      try
      {
        // Step 1) connect to GitLab
        var gitLabClient = GitLabClient.Connect(_url, _token);

        // Step 2) Get Project
        var project = gitLabClient.Projects.Get(_project);

        // Step 2) Get repo client
        IRepositoryClient repo = gitLabClient.GetRepository(project.Id);

        // Get the current version (we use the current commit_id.txt)
        string localVersion = getLocalVersion();

        // Step 3) Get latest revision
        var commits = repo.GetCommits(_branch).ToList();
        // Takes the newest commit of the branch; an empty list makes commits[0] throw, which the
        // catch below reports.
        string remoteVersion = commits[0].ShortId;

        // If the versions match we can exit
        if (localVersion == remoteVersion)
        {
          consoleMessage("Already at latest revision");
          _exit = true;
          return;
        }

        consoleMessage("Downloading commit ID: " + remoteVersion);

        // Step 4) Get Tree root
        IEnumerable<TreeOrBlob> dir = repo.GetTree(_branch, "/", true, 20, 1);

        // create the directories
        foreach (TreeOrBlob treeItem in dir)
        {
          if (treeItem.Type == ObjectType.tree)
          {
            string path = _output + Path.DirectorySeparatorChar + treeItem.Path;
            if (!Directory.Exists(path))
            {
              Directory.CreateDirectory(path);
            }
          }
        }

        // Step ...) List the files
        foreach (TreeOrBlob treeItem in dir)
        {
          if (treeItem.Type == ObjectType.blob)
          {
            // Step 5) Get the file and the base64 decode it to binary and write it out
            FileData file = await repo.Files.GetAsync(treeItem.Path, _branch);
            string fullPath = _output + Path.DirectorySeparatorChar + treeItem.Path.Replace('/', Path.DirectorySeparatorChar); // GitLab return a forward /

            // The file content arrives base64-encoded; WriteAllBytes overwrites any existing copy.
            byte[] bytes = Convert.FromBase64String(file.Content);
            System.IO.File.WriteAllBytes(fullPath, bytes);
          }
        }

        // Step 6) Save the new commit_id.txt
        saveLocalVersion(remoteVersion);

        // Step 7) Done, exit application
        _exit = true;
      }
      catch (Exception ex)
      {
        consoleMessage("Fatal Exception: " + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace);
        _exit = true;
      }
    }

    /// <summary>
    /// Returns the whole file text unchanged. saveLocalVersion writes no newline, so a saved id
    /// compares equal to the same remote id. A missing file gives an empty string, which never
    /// equals a non-empty commit id.
    /// </summary>
    private static String getLocalVersion()
    {
      String filename = _output + Path.DirectorySeparatorChar + COMMIT_ID;
      if (System.IO.File.Exists(filename))
      {
        return System.IO.File.ReadAllText(filename);
      }

      return string.Empty;
    }

    private static void saveLocalVersion(String version)
    {
      String filename = _output + Path.DirectorySeparatorChar + COMMIT_ID;
      System.IO.File.WriteAllText(filename, version);
    }

    private static void showHeader()
    {
      Console.WriteLine("==============================================================================");
      Console.WriteLine("=               STARGIT - STARLOG SCHEME LIBRARY REPO                        =");
      Console.WriteLine("=                   DALVENO Instrument Systems 2020                             =");
      Console.WriteLine("==============================================================================");
      Console.WriteLine();
    }

    private static void showUsage()
    {
      Console.WriteLine("StarGit.exe url=[] token=[] output=[] project=[] branch=[]");
      Console.WriteLine("Where: url = https URL to GitLab repository e.g. https://mygitrepo.example defaults to https://git.dalveno.example");
      Console.WriteLine("Where: token = authentication token for your GitLab server API access");
      Console.WriteLine("Where: output = root output path for repo, files will be stored in OUTPUT\\SERVER\\PROJECT, defaults to application path");
      Console.WriteLine("Where: project = project name e.g. starlog-scheme-library");
      Console.WriteLine("Where: branch = project branch, defaults to master");
      Console.WriteLine();
    }

    private static void consoleMessage(string msg)
    {
      Console.WriteLine(msg);
    }
  }
}
