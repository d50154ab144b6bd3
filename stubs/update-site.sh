# Starts the stand-in update site (nginx, stubs/update-site.conf) unless it already answers.
cd "$(dirname "$0")"
(exec 3<>/dev/tcp/127.0.0.1/8642) 2>/dev/null || nginx -e stderr -p "$PWD" -c update-site.conf
