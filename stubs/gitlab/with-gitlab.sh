#!/usr/bin/env bash
# Starts the GitLab stand-in on 127.0.0.1:${GITLAB_PORT:-8443} for the git repository REPO (token
# ${GITLAB_TOKEN:-secret}), trusts its certificate through SSL_CERT_FILE, runs the given command,
# and stops the stand-in when it ends.
#   stubs/gitlab/with-gitlab.sh REPO COMMAND...
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
repo=$1; shift
port=${GITLAB_PORT:-8443}
dotnet build -v q -nologo "$here/gitlab.csproj" >/dev/null
export SSL_CERT_FILE=/tmp/gitlab-standin-$port.crt
rm -f "$SSL_CERT_FILE"
dotnet "$here/bin/Debug/net10.0/gitlab.dll" "$port" "$repo" "${GITLAB_TOKEN:-secret}" "$SSL_CERT_FILE" > /tmp/gitlab-standin-$port.log &
server=$!
trap 'kill $server 2>/dev/null' EXIT
until grep -q "Now listening" /tmp/gitlab-standin-$port.log 2>/dev/null; do sleep 0.2; done
"$@"
