// Stand-in for a GitLab server: the REST API v4 requests that the NGitLab stand-in makes, over
// HTTPS on 127.0.0.1, for one local git repository read with git itself. The project's path is the
// repository folder's name and its id is 1. A self-signed certificate for 127.0.0.1 is made at
// start and written as PEM to CERT_FILE, for the client's trust settings (SSL_CERT_FILE).
//
//   dotnet gitlab.dll PORT REPOSITORY TOKEN [CERT_FILE=/tmp/gitlab-standin.crt]
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;

// Answers a few GitLab REST API v4 reads over HTTPS on the loopback address from one local
// repository, running git for each. A new self-signed certificate is exported as PEM before
// listening. Every request needs the token in PRIVATE-TOKEN; GitLab also accepts an Authorization
// bearer header, which here gets 401.
int port = int.Parse(args[0]);
string repository = Path.GetFullPath(args[1]), token = args[2];
string certFile = args.Length > 3 ? args[3] : "/tmp/gitlab-standin.crt";
string projectPath = Path.GetFileName(repository.TrimEnd('/'));

var certificate = MakeCertificate();
File.WriteAllText(certFile, certificate.ExportCertificatePem());

var builder = WebApplication.CreateSlimBuilder();
builder.WebHost.ConfigureKestrel(k => k.Listen(IPAddress.Loopback, port, l => l.UseHttps(certificate)));
var app = builder.Build();

app.Use(async (context, next) =>
{
    if (context.Request.Headers["PRIVATE-TOKEN"] != token)
        await Results.Json(new { message = "401 Unauthorized" }, statusCode: 401).ExecuteAsync(context);
    else
        await next(context);
});

app.MapGet("/api/v4/projects/{id}", (string id) =>
    IsProject(id) ? Results.Json(new { id = 1, path = projectPath, path_with_namespace = projectPath }) : NotFound("Project"));

app.MapGet("/api/v4/projects/{id}/repository/commits", (HttpContext context, string id, string ref_name, int? per_page, int? page) =>
{
    if (!IsProject(id)) return NotFound("Project");
    var log = Git("log", "--format=%H%x09%s", ref_name ?? "HEAD");
    if (log == null) return NotFound("Ref");
    var commits = log.Split('\n', StringSplitOptions.RemoveEmptyEntries).Select(l => l.Split('\t'))
        .Select(c => new { id = c[0], short_id = c[0].Substring(0, 8), title = c.Length > 1 ? c[1] : "" });
    return Page(context, commits.ToArray(), per_page ?? 20, page ?? 1);
});

app.MapGet("/api/v4/projects/{id}/repository/tree", (HttpContext context, string id, string @ref, string path, bool? recursive, int? per_page, int? page) =>
{
    if (!IsProject(id)) return NotFound("Project");
    path = (path ?? "").Trim('/');
    var arguments = new[] { "ls-tree", "-z" }.Concat(recursive == true ? new[] { "-r", "-t" } : new string[0])
        .Append(@ref ?? "HEAD").Concat(path == "" ? new string[0] : new[] { "--", path + "/" }).ToArray();
    var listing = Git(arguments);
    if (listing == null || (path != "" && listing == "")) return NotFound("Tree");
    var entries = listing.Split('\0', StringSplitOptions.RemoveEmptyEntries).Select(e => e.Split('\t'))
        .Select(e => new { id = e[0].Split(' ')[2], name = Path.GetFileName(e[1]), type = e[0].Split(' ')[1], path = e[1], mode = e[0].Split(' ')[0] })
        .Where(e => e.type != "commit");
    return Page(context, entries.ToArray(), per_page ?? 20, page ?? 1);
});

app.MapGet("/api/v4/projects/{id}/repository/files/{*file}", (string id, string file, string @ref) =>
{
    if (!IsProject(id)) return NotFound("Project");
    file = Uri.UnescapeDataString(file);
    // A missing ref falls back to HEAD here, while GitLab requires ref on this endpoint.
    var bytes = GitBytes("cat-file", "blob", (@ref ?? "HEAD") + ":" + file);
    if (bytes == null) return NotFound("File");
    return Results.Json(new { file_name = Path.GetFileName(file), file_path = file, size = bytes.Length, encoding = "base64", content = Convert.ToBase64String(bytes), @ref });
});

Console.WriteLine($"gitlab stand-in: project {projectPath} (id 1) from {repository} on https://127.0.0.1:{port}, certificate {certFile}");
app.Run();

bool IsProject(string id) => id == "1" || Uri.UnescapeDataString(id) == projectPath;

IResult NotFound(string what) => Results.Json(new { message = "404 " + what + " Not Found" }, statusCode: 404);

IResult Page<T>(HttpContext context, T[] items, int perPage, int page)
{
    // Only X-Next-Page and X-Total are set, and X-Next-Page is left out on the last page; GitLab
    // also sends X-Page, X-Per-Page and X-Total-Pages.
    if (page * perPage < items.Length) context.Response.Headers["X-Next-Page"] = (page + 1).ToString();
    context.Response.Headers["X-Total"] = items.Length.ToString();
    return Results.Json(items.Skip((page - 1) * perPage).Take(perPage));
}

string Git(params string[] arguments)
{
    var bytes = GitBytes(arguments);
    return bytes == null ? null : System.Text.Encoding.UTF8.GetString(bytes);
}

byte[] GitBytes(params string[] arguments)
{
    var start = new ProcessStartInfo("git") { WorkingDirectory = repository, RedirectStandardOutput = true, RedirectStandardError = true };
    foreach (var a in arguments) start.ArgumentList.Add(a);
    using var git = Process.Start(start);
    var output = new MemoryStream();
    git.StandardOutput.BaseStream.CopyTo(output);
    git.WaitForExit();
    return git.ExitCode == 0 ? output.ToArray() : null;
}

X509Certificate2 MakeCertificate()
{
    using var key = RSA.Create(2048);
    var request = new CertificateRequest("CN=127.0.0.1", key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
    var names = new SubjectAlternativeNameBuilder();
    names.AddIpAddress(IPAddress.Loopback);
    request.CertificateExtensions.Add(names.Build());
    request.CertificateExtensions.Add(new X509BasicConstraintsExtension(true, false, 0, true));
    request.CertificateExtensions.Add(new X509EnhancedKeyUsageExtension(new OidCollection { new Oid("1.3.6.1.5.5.7.3.1") }, false));
    return request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1));
}
