#!/usr/bin/python3
# Stand-in for Visual Studio's devenv.exe with Reporting Services projects, as the OEE wizard
# uses it: `devenv.exe /deploy Release "<dir>\Reports.sln" /out "<dir>\log.txt"` publishes the
# solution's reports to the report server. Here "publishing" copies the report project's data
# sources and reports into a local folder named after its TargetServerURL and TargetFolder:
#
#   <root>/<host><url path>/<TargetFolder>/<report>.rdl
#   <root>/<host><url path>/<TargetDataSourceFolder>/<data source>.rds
#
# <root> is $OEE_REPORTS_ROOT, or /var/lib/oee-reports. It writes the /out log file and prints
# one line (the wizard shows it). Exit code 0 when every project deployed, 1 otherwise.
# install.sh installs it as <InstallDir>devenv.exe and registers InstallDir in Mono's registry.
import os
import shutil
import sys
import xml.etree.ElementTree as ET
from urllib.parse import urlsplit

DEFAULT_ROOT = "/var/lib/oee-reports"


def unix_path(p):
    """The wizard passes Windows-style paths (backslashes); relative ones are taken from the cwd."""
    return os.path.abspath(p.replace("\\", "/"))


def parse_args(argv):
    opts = {"deploy": None, "out": None, "project": None, "solution": None}
    i = 0
    while i < len(argv):
        a = argv[i]
        key = a[1:].lower() if a[:1] in ("/", "-") else None
        if key in ("deploy", "out", "project"):
            opts[key] = argv[i + 1] if i + 1 < len(argv) else ""
            i += 2
            continue
        # Anything else is the solution (a Unix absolute path also starts with "/").
        opts["solution"] = a
        i += 1
    if opts["deploy"] is None or not opts["solution"]:
        raise SystemExit('usage: devenv.exe /deploy <Configuration> "<solution.sln>" [/out "<log file>"]')
    return opts


def solution_projects(sln):
    """Project lines: Project("{type}") = "name", "relative\\path.rptproj", "{guid}"."""
    projects = []
    with open(sln, encoding="utf-8-sig") as fh:
        for line in fh:
            line = line.strip()
            if line.startswith("Project(") and "=" in line:
                parts = [p.strip().strip('"') for p in line.split("=", 1)[1].split(",")]
                if len(parts) >= 2 and parts[1].lower().endswith(".rptproj"):
                    projects.append((parts[0], os.path.join(os.path.dirname(sln), parts[1].replace("\\", "/"))))
    return projects


def safe_parts(path):
    """Folder names from a URL path or a target folder, without empty, '.' or '..' parts."""
    return [p for p in path.replace("\\", "/").split("/") if p not in ("", ".", "..")]


def deploy_project(name, rptproj, config, root, log):
    doc = ET.parse(rptproj).getroot()
    options = None
    for c in doc.findall("Configurations/Configuration"):
        if (c.findtext("Name") or "").lower() == config.lower():
            options = c.find("Options")
    if options is None:
        raise RuntimeError("configuration '%s' not found in %s" % (config, rptproj))
    url = (options.findtext("TargetServerURL") or "").strip()
    target = options.findtext("TargetFolder") or ""
    ds_target = options.findtext("TargetDataSourceFolder") or "Data Sources"
    overwrite_ds = (options.findtext("OverwriteDataSources") or "false").strip().lower() == "true"
    u = urlsplit(url)
    if u.scheme not in ("http", "https") or not u.netloc:
        raise RuntimeError("TargetServerURL '%s' is not an http(s) address" % url)
    server = os.path.join(root, *safe_parts(u.netloc + "/" + u.path))
    rpt_dir = os.path.join(server, *safe_parts(target))
    ds_dir = os.path.join(server, *safe_parts(ds_target))
    log.append("Deploying to %s" % url)
    base = os.path.dirname(rptproj)
    counts = [0, 0]
    for kind, dest, n in (("DataSources", ds_dir, 0), ("Reports", rpt_dir, 1)):
        for item in doc.findall(kind + "/ProjectItem"):
            src = os.path.join(base, (item.findtext("FullPath") or item.findtext("Name") or "").replace("\\", "/"))
            ET.parse(src)  # a report or data source that is not well-formed XML fails the deploy
            os.makedirs(dest, exist_ok=True)
            out = os.path.join(dest, os.path.basename(src))
            shown = "/" + "/".join(safe_parts(os.path.relpath(dest, server)) + [os.path.splitext(os.path.basename(src))[0]])
            if n == 0 and os.path.exists(out) and not overwrite_ds:
                log.append("Data source '%s' already exists and was not overwritten." % shown)
                continue
            shutil.copyfile(src, out)
            log.append("Deploying %s '%s'." % ("data source" if n == 0 else "report", shown))
            counts[n] += 1
    return url.rstrip("/") + "/" + "/".join(safe_parts(target)), rpt_dir, counts


def plural(n, word):
    return "%d %s%s" % (n, word, "" if n == 1 else "s")


def main(argv):
    opts = parse_args(argv)
    config = opts["deploy"]
    sln = unix_path(opts["solution"])
    logfile = unix_path(opts["out"]) if opts["out"] else None
    root = os.environ.get("OEE_REPORTS_ROOT") or DEFAULT_ROOT
    log, ok, failed, summary = [], 0, 0, []
    try:
        projects = solution_projects(sln)
        if not projects:
            raise RuntimeError("no report project in " + sln)
    except (OSError, RuntimeError) as e:
        projects = []
        log.append("error: %s" % e)
        failed += 1
    for name, rptproj in projects:
        if opts["project"] and opts["project"].lower() not in (name.lower(), os.path.basename(rptproj).lower()):
            continue
        log.append("------ Deploy started: Project: %s, Configuration: %s ------" % (name, config))
        try:
            where, folder, (nds, nrep) = deploy_project(name, rptproj, config, root, log)
            log.append("Deploy complete -- 0 errors, 0 warnings")
            summary.append("%s and %s published to %s (folder %s)" % (
                plural(nrep, "report"), plural(nds, "data source"), where, folder))
            ok += 1
        except (OSError, RuntimeError, ET.ParseError) as e:
            log.append("error: %s" % e)
            log.append("Deploy complete -- 1 errors, 0 warnings")
            failed += 1
    tail = "========== Deploy: %d succeeded, %d failed, 0 skipped ==========" % (ok, failed)
    log.append(tail)
    line = tail.strip("= ") + ("; " + "; ".join(summary) if summary else "") + ("; log " + logfile if logfile else "")
    if logfile:
        try:
            os.makedirs(os.path.dirname(logfile), exist_ok=True)
            with open(logfile, "w", encoding="utf-8") as fh:
                fh.write("\n".join(log) + "\n")
        except OSError as e:
            line += " (log not written: %s)" % e
    print(line if not failed else line + " -- " + "; ".join(l for l in log if l.startswith("error:")))
    return 0 if failed == 0 else 1


if __name__ == "__main__":
    sys.exit(main(sys.argv[1:]))
