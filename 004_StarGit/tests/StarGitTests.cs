using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

namespace StarGit.Tests
{
    /// <summary>A git repository served by the GitLab stand-in (stubs/gitlab) on 127.0.0.1.</summary>
    public class GitLabServer : IDisposable
    {
        /// <summary>
        /// Eight GUID hex digits give each fixture its own root.
        /// </summary>
        public readonly string Root = Path.Combine(Path.GetTempPath(), "stargit-" + Guid.NewGuid().ToString("N").Substring(0, 8));
        public readonly string Repository, Url, Certificate;
        readonly Process server;

        public GitLabServer()
        {
            Repository = Path.Combine(Root, "schemes");
            Directory.CreateDirectory(Path.Combine(Repository, "sub", "deep"));
            // Naming the branch master matters: the branch test checks master out again after
            // committing elsewhere.
            Git("init", "-q", "-b", "master");
            File.WriteAllText(Path.Combine(Repository, "a.txt"), "first scheme\n");
            // i × 7 is truncated to a byte, so the file is binary and must come back byte for
            // byte.
            File.WriteAllBytes(Path.Combine(Repository, "sub", "logo.bin"), Enumerable.Range(0, 4096).Select(i => (byte)(i * 7)).ToArray());
            File.WriteAllText(Path.Combine(Repository, "sub", "deep", "d.ldr"), "deep\n");
            Commit("first");

            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            Url = "https://127.0.0.1:" + port;
            Certificate = Path.Combine(Root, "gitlab.crt");
            server = Process.Start(new ProcessStartInfo("dotnet", $"gitlab.dll {port} {Repository} secret {Certificate}") { RedirectStandardOutput = true });
            while (!server.StandardOutput.ReadLine().Contains("Now listening")) { }
        }

        public void Commit(string message)
        {
            Git("add", "-A");
            // The identity is given per command with -c, so no git configuration is needed.
            Git("-c", "user.name=Test", "-c", "user.email=test@example.com", "commit", "-q", "-m", message);
        }

        public void Git(params string[] args)
        {
            var start = new ProcessStartInfo("git") { WorkingDirectory = Repository };
            foreach (var a in args) start.ArgumentList.Add(a);
            // Each git command is waited for, but its exit code is not checked.
            Process.Start(start).WaitForExit();
        }

        /// <summary>Runs the built StarGit (delay=0) after any prefix command, trusting the stand-in's certificate.</summary>
        public string StarGit(params string[] args)
        {
            // args[0] is the program, so a prefix such as "unshare -n" can come before "dotnet
            // StarGit.dll".
            var start = new ProcessStartInfo(args[0]) { RedirectStandardOutput = true };
            foreach (var a in args.Skip(1).Append("delay=0")) start.ArgumentList.Add(a);
            start.Environment["SSL_CERT_FILE"] = Certificate;
            using var process = Process.Start(start);
            // Reading to the end before WaitForExit keeps a full output pipe from stalling the
            // child.
            var output = process.StandardOutput.ReadToEnd();
            process.WaitForExit();
            return output;
        }

        public string Download(string output, string token = "secret", string project = "schemes") =>
            StarGit("dotnet", "StarGit.dll", "url=" + Url, "token=" + token, "project=" + project, "output=" + output);

        public string NewOutput()
        {
            var dir = Path.Combine(Root, "out-" + Guid.NewGuid().ToString("N").Substring(0, 6));
            Directory.CreateDirectory(dir);
            return dir;
        }

        public void Dispose() => server.Kill();
    }

    public class StarGitTests : IClassFixture<GitLabServer>
    {
        readonly GitLabServer gitlab;
        public StarGitTests(GitLabServer gitlab) { this.gitlab = gitlab; }

        [Fact]
        public void Download_WritesEveryFile_ThenIsAtLatest_ThenFetchesANewCommit()
        {
            var output = gitlab.NewOutput();

            Assert.Contains("Done!", gitlab.Download(output));
            foreach (var file in new[] { "a.txt", "sub/logo.bin", "sub/deep/d.ldr" })
                Assert.Equal(File.ReadAllBytes(Path.Combine(gitlab.Repository, file)), File.ReadAllBytes(Path.Combine(output, file)));
            var first = File.ReadAllText(Path.Combine(output, "commit_id.txt"));
            // commit_id.txt holds the eight-character short commit id.
            Assert.Equal(8, first.Length);

            // A second run with no new commit must report that it is already at the latest
            // revision.
            Assert.Contains("Already at latest revision", gitlab.Download(output));

            File.WriteAllText(Path.Combine(gitlab.Repository, "a.txt"), "second scheme\n");
            gitlab.Commit("second");
            Assert.Contains("Downloading commit ID: ", gitlab.Download(output));
            Assert.Equal("second scheme\n", File.ReadAllText(Path.Combine(output, "a.txt")));
            Assert.NotEqual(first, File.ReadAllText(Path.Combine(output, "commit_id.txt")));
        }

        [Fact]
        public void Branch_RecordsThatBranchsNewestCommit_ThenFetchesItsNextCommit()
        {
            var output = gitlab.NewOutput();
            string DownloadField() => gitlab.StarGit("dotnet", "StarGit.dll", "url=" + gitlab.Url, "token=secret", "project=schemes", "branch=field", "output=" + output);
            void CommitOnField(string text)
            {
                // checkout -B creates or resets field at master's current head, so each field
                // commit sits on top of master; checking master out again leaves other tests
                // committing there.
                gitlab.Git("checkout", "-q", "-B", "field");
                File.WriteAllText(Path.Combine(gitlab.Repository, "field.txt"), text);
                gitlab.Commit(text);
                gitlab.Git("checkout", "-q", "master");
            }

            CommitOnField("field 1");
            Assert.Contains("Done!", DownloadField());
            Assert.Equal("field 1", File.ReadAllText(Path.Combine(output, "field.txt")));

            CommitOnField("field 2");
            Assert.Contains("Downloading commit ID: ", DownloadField());
            Assert.Equal("field 2", File.ReadAllText(Path.Combine(output, "field.txt")));
        }

        [Fact]
        public void TreeOfMoreThanOnePage_EveryFileDownloaded()
        {
            var many = Path.Combine(gitlab.Repository, "many");
            Directory.CreateDirectory(many);
            // Twenty-four more files, each holding its own index, together with the earlier
            // entries make the recursive tree span more than one page.
            for (int i = 0; i < 24; i++) File.WriteAllText(Path.Combine(many, i + ".txt"), i.ToString());
            gitlab.Commit("many");
            var output = gitlab.NewOutput();

            Assert.Contains("Done!", gitlab.Download(output));
            Assert.All(Enumerable.Range(0, 24), i => Assert.Equal(i.ToString(), File.ReadAllText(Path.Combine(output, "many", i + ".txt"))));
        }

        [Fact]
        public void WrongTokenOrUnknownProject_FatalException_RevisionKept()
        {
            var output = gitlab.NewOutput();
            // A preset id shows that failed runs leave commit_id.txt unchanged.
            File.WriteAllText(Path.Combine(output, "commit_id.txt"), "0123abcd");

            Assert.Contains("Fatal Exception", gitlab.Download(output, token: "wrong"));
            Assert.Contains("Fatal Exception", gitlab.Download(output, project: "unknown"));
            Assert.Equal("0123abcd", File.ReadAllText(Path.Combine(output, "commit_id.txt")));
            // Nothing but commit_id.txt may be written when the run fails.
            Assert.Equal(new[] { "commit_id.txt" }, Directory.GetFileSystemEntries(output).Select(Path.GetFileName));
        }

        [Fact]
        public void Refusals_AndNoInternetConnection()
        {
            // Plain http is refused as insecure, and other schemes such as ftp as invalid.
            Assert.Contains("Insecure URL specified - use https", gitlab.StarGit("dotnet", "StarGit.dll", "url=http://127.0.0.1", "token=t", "project=p"));
            Assert.Contains("Invalid URL specified", gitlab.StarGit("dotnet", "StarGit.dll", "url=ftp://127.0.0.1", "token=t", "project=p"));
            Assert.Contains("No authentication token specified", gitlab.StarGit("dotnet", "StarGit.dll", "url=" + gitlab.Url, "project=p"));
            Assert.Contains("No project specified", gitlab.StarGit("dotnet", "StarGit.dll", "url=" + gitlab.Url, "token=t"));
            // An unknown name=value setting is reported by its name.
            Assert.Contains("Unknown parameter: colour", gitlab.StarGit("dotnet", "StarGit.dll", "colour=red"));
            // No interface but a down loopback in a new network namespace (root only).
            Assert.Contains("No internet connection", gitlab.StarGit("unshare", "-n", "dotnet", "StarGit.dll", "url=" + gitlab.Url, "token=secret", "project=schemes"));
        }
    }
}
