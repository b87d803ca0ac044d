// Stand-in for the NGitLab client library (not served by NuGet here): only the members StarGit
// calls, each an HTTPS request to the GitLab REST API v4 with the token, read from its JSON answer.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Text.Json;
using System.Text.Json.Serialization;
using System.Threading.Tasks;
using NGitLab.Models;

namespace NGitLab
{
    public class GitLabClient
    {
        readonly Api api;

        GitLabClient(Api api)
        {
            this.api = api;
            Projects = new ProjectClient(api);
        }

        public static GitLabClient Connect(string hostUrl, string apiToken) => new GitLabClient(new Api(hostUrl, apiToken));

        public ProjectClient Projects { get; }

        public IRepositoryClient GetRepository(int projectId) => new RepositoryClient(api, projectId);
    }

    public class ProjectClient
    {
        readonly Api api;
        internal ProjectClient(Api api) { this.api = api; }

        /// <summary>A project by its id or its path with namespace.</summary>
        public Project Get(string idOrPath) => api.Get<Project>("projects/" + Uri.EscapeDataString(idOrPath)).Value;
    }

    public interface IRepositoryClient
    {
        /// <summary>The commits of the branch or tag refName, newest first, fetched page by page.</summary>
        IEnumerable<Commit> GetCommits(string refName);

        /// <summary>The tree's entries from page on, perPage to a request, fetched page by page.</summary>
        IEnumerable<TreeOrBlob> GetTree(string @ref, string path, bool recursive, int perPage, int page);

        FilesClient Files { get; }
    }

    class RepositoryClient : IRepositoryClient
    {
        readonly Api api;
        readonly string repository;

        public RepositoryClient(Api api, int projectId)
        {
            this.api = api;
            repository = "projects/" + projectId + "/repository/";
            Files = new FilesClient(api, repository);
        }

        public FilesClient Files { get; }

        public IEnumerable<Commit> GetCommits(string refName) =>
            Pages<Commit>("commits?ref_name=" + Uri.EscapeDataString(refName) + "&per_page=100", "1");

        public IEnumerable<TreeOrBlob> GetTree(string @ref, string path, bool recursive, int perPage, int page) =>
            Pages<TreeOrBlob>("tree?ref=" + Uri.EscapeDataString(@ref) + "&path=" + Uri.EscapeDataString(path) +
                "&recursive=" + recursive.ToString().ToLowerInvariant() + "&per_page=" + perPage, page.ToString());

        IEnumerable<T> Pages<T>(string query, string page)
        {
            while (!string.IsNullOrEmpty(page))
            {
                var answer = api.Get<T[]>(repository + query + "&page=" + page);
                foreach (var item in answer.Value) yield return item;
                page = answer.NextPage;
            }
        }
    }

    public class FilesClient
    {
        readonly Api api;
        readonly string repository;
        internal FilesClient(Api api, string repository) { this.api = api; this.repository = repository; }

        public async Task<FileData> GetAsync(string filePath, string @ref)
        {
            using var answer = await api.Client.GetAsync(repository + "files/" + Uri.EscapeDataString(filePath) + "?ref=" + Uri.EscapeDataString(@ref));
            answer.EnsureSuccessStatusCode();
            return JsonSerializer.Deserialize<FileData>(await answer.Content.ReadAsStringAsync(), Api.Json);
        }
    }

    class Api
    {
        internal static readonly JsonSerializerOptions Json = new JsonSerializerOptions { Converters = { new JsonStringEnumConverter() } };
        internal readonly HttpClient Client;

        public Api(string hostUrl, string apiToken)
        {
            Client = new HttpClient { BaseAddress = new Uri(hostUrl.TrimEnd('/') + "/api/v4/") };
            Client.DefaultRequestHeaders.Add("PRIVATE-TOKEN", apiToken);
        }

        public (T Value, string NextPage) Get<T>(string relativeUrl)
        {
            using var answer = Client.Send(new HttpRequestMessage(HttpMethod.Get, relativeUrl));
            answer.EnsureSuccessStatusCode();
            var next = answer.Headers.TryGetValues("X-Next-Page", out var values) ? values.FirstOrDefault() : null;
            return (JsonSerializer.Deserialize<T>(answer.Content.ReadAsStream(), Json), next);
        }
    }
}

namespace NGitLab.Models
{
    /// <summary>
    /// This stub's Project reads only the id from the answer, while NGitLab's Project model also
    /// carries the name, path and many other project fields.
    /// </summary>
    public class Project
    {
        [JsonPropertyName("id")] public int Id { get; set; }
    }

    /// <summary>
    /// Only ShortId is mapped here, while NGitLab's Commit also holds the full id, title, message
    /// and author fields.
    /// </summary>
    public class Commit
    {
        [JsonPropertyName("short_id")] public string ShortId { get; set; }
    }

    public enum ObjectType { blob, tree }

    /// <summary>
    /// Entries keep just type and path, unlike NGitLab's model, which also has the object id, name
    /// and mode.
    /// </summary>
    public class TreeOrBlob
    {
        [JsonPropertyName("type")] public ObjectType Type { get; set; }
        [JsonPropertyName("path")] public string Path { get; set; }
    }

    /// <summary>
    /// Only the base64 content is read here, while NGitLab's FileData also holds the file name,
    /// path and encoding.
    /// </summary>
    public class FileData
    {
        /// <summary>The file's bytes in base64.</summary>
        [JsonPropertyName("content")] public string Content { get; set; }
    }
}
