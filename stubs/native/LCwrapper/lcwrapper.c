/* Stands in for LCwrapper.dll, the latent-class engine's wrapper (entry point autoclass_nasa_wrapper)
 * called by LatentClass.vb. It hands the work on to Debian's AutoClass C program (`autoclass`):
 *   op 11  search : fn1..fn4 = .db2 .hd2 .model .s-params; ibuf in [0] seed (unused: the program
 *                   seeds itself), [1] criterion (3 = AIC, 0 = -2 log likelihood); dbuf in [0] max
 *                   classes (0 = no limit). Out per shown solution i: ibuf[3i] classes, [3i+1]
 *                   cycles of the try that found it, [3i+2] duplicates; dbuf[i] criterion value.
 *                   Solutions are shown best (lowest criterion) first; <stem>.lcmap keeps the
 *                   program's own numbers of the shown solutions for op 22.
 *   op 22  report : fn1..fn3 = .results-bin .search .r-params; dbuf = probabilities, class slot
 *                   major: P(class c of the k-th listed solution | row r) at (skip_k + c)*rows + r.
 *   op 33  predict: nothing to do.
 * Returns 1 on success, 2 when the program fails (shown by the caller as "Exception 1"). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <fcntl.h>
#include <math.h>
#include <sys/wait.h>

#define MAXSOL 256

static int run_autoclass(const char *mode, const char *a, const char *b, const char *c,
                         const char *d, const char *outfile)
{
    pid_t pid = fork();
    int status;
    if (pid < 0) return -1;
    if (pid == 0) {
        int fd = open(outfile, O_WRONLY | O_CREAT | O_TRUNC, 0644);
        if (fd >= 0) { dup2(fd, 1); dup2(fd, 2); close(fd); }
        if (d) execlp("autoclass", "autoclass", mode, a, b, c, d, (char *)NULL);
        else execlp("autoclass", "autoclass", mode, a, b, c, (char *)NULL);
        _exit(127);
    }
    if (waitpid(pid, &status, 0) < 0) return -1;
    return WIFEXITED(status) ? WEXITSTATUS(status) : -1;
}

static void stem_of(const char *path, char *out, size_t n)
{
    const char *dot = strrchr(path, '.'), *slash = strrchr(path, '/');
    size_t len = (dot && (!slash || dot > slash)) ? (size_t)(dot - path) : strlen(path);
    if (len >= n) len = n - 1;
    memcpy(out, path, len);
    out[len] = 0;
}

static int file_exists(const char *p) { return access(p, R_OK) == 0; }

/* Free parameters of one class from the .hd2: 2 per real attribute, range-1 per discrete one. */
static int params_per_class(const char *hd2)
{
    FILE *f = fopen(hd2, "r");
    char line[1024];
    int n = 0;
    if (!f) return 0;
    while (fgets(line, sizeof line, f)) {
        char *r;
        if (strstr(line, " real ")) n += 2;
        else if (strstr(line, " discrete ") && (r = strstr(line, "range")) != NULL) n += atoi(r + 5) - 1;
    }
    fclose(f);
    return n;
}

static int read_n_save(const char *sparams)
{
    FILE *f = fopen(sparams, "r");
    char line[1024];
    int n = 0;
    if (!f) return 0;
    while (fgets(line, sizeof line, f)) {
        if (strncmp(line, "n_save", 6) == 0) {
            char *e = strchr(line, '=');
            n = atoi(e ? e + 1 : line + 6);
        }
    }
    fclose(f);
    return n;
}

typedef struct { double lnp, crit; int classes, try_, dups, cycles, num; } sol_t;

static int search(const char *db2, const char *hd2, const char *model, const char *sparams,
                  int *ibuf, double *dbuf)
{
    char stem[4096], out[4200], mapfn[4200], line[4200];
    sol_t s[MAXSOL];
    int ns = 0, i, j, nsave = read_n_save(sparams), crit = ibuf[1];
    int maxc = (int)dbuf[0], k = params_per_class(hd2);
    FILE *f;

    stem_of(sparams, stem, sizeof stem);
    if (maxc > 0) { /* start the search only at class counts within the limit */
        f = fopen(sparams, "a");
        if (f) {
            fprintf(f, "start_j_list = 2");
            for (j = 3; j <= maxc && j <= 25; j++) fprintf(f, ", %d", j);
            fprintf(f, "\n");
            fclose(f);
        }
    }
    snprintf(out, sizeof out, "%s.lcout", stem);
    run_autoclass("-search", db2, hd2, model, sparams, out);
    snprintf(line, sizeof line, "%s.results-bin", stem);
    if (!file_exists(line)) return 2;

    f = fopen(out, "r");
    if (!f) return 2;
    {
        int saved = 0;
        while (fgets(line, sizeof line, f)) {
            char *p = strstr(line, "PROBABILITY  exp(");
            if (p && strstr(line, "*SAVED*") && ns < MAXSOL) {
                sol_t *x = &s[ns];
                char *d;
                memset(x, 0, sizeof *x);
                x->lnp = atof(p + 17);
                p = strstr(line, "N_CLASSES");
                x->classes = p ? atoi(p + 9) : 0;
                p = strstr(line, "FOUND ON TRY");
                x->try_ = p ? atoi(p + 12) : 0;
                d = strstr(line, "DUPS");
                x->dups = d ? atoi(d + 4) : 0;
                x->num = ++saved;
                if (maxc <= 0 || x->classes <= maxc) ns++;
            } else if (strncmp(line, "try ", 4) == 0) {
                int t = atoi(line + 4);
                char *c = strstr(line, "num_cycles");
                for (i = 0; i < ns; i++)
                    if (s[i].try_ == t && c) s[i].cycles = atoi(c + 10);
            }
        }
    }
    fclose(f);
    if (ns == 0) return 2;

    for (i = 0; i < ns; i++) {
        int npar = (s[i].classes - 1) + k * s[i].classes;
        s[i].crit = -2.0 * s[i].lnp + (crit != 0 ? 2.0 * npar : 0.0);
    }
    for (i = 1; i < ns; i++) /* lowest criterion first */
        for (j = i; j > 0 && s[j].crit < s[j - 1].crit; j--) {
            sol_t t = s[j]; s[j] = s[j - 1]; s[j - 1] = t;
        }
    if (nsave <= 0 || nsave > ns) nsave = ns;
    snprintf(mapfn, sizeof mapfn, "%s.lcmap", stem);
    f = fopen(mapfn, "w");
    if (!f) return 2;
    for (i = 0; i < nsave; i++) {
        ibuf[3 * i] = s[i].classes;
        ibuf[3 * i + 1] = s[i].cycles;
        ibuf[3 * i + 2] = s[i].dups;
        dbuf[i] = s[i].crit;
        fprintf(f, "%d %d\n", s[i].num, s[i].classes);
    }
    fclose(f);
    return 1;
}

static int report(const char *results, const char *searchfn, const char *rparams, double *prob)
{
    char stem[4096], mapfn[4200], rp[4200], out[4200], line[4096];
    int map[MAXSOL], mapc[MAXSOL], nmap = 0, list[MAXSOL], nlist = 0, i, rows = 0, skip;
    FILE *f, *g;

    stem_of(searchfn, stem, sizeof stem);
    snprintf(mapfn, sizeof mapfn, "%s.lcmap", stem);
    f = fopen(mapfn, "r");
    if (!f) return 2;
    while (nmap < MAXSOL && fscanf(f, "%d %d", &map[nmap], &mapc[nmap]) == 2) nmap++;
    fclose(f);

    /* the caller's r-params: clsf_n_list numbers the solutions as shown */
    f = fopen(rparams, "r");
    if (!f) return 2;
    while (fgets(line, sizeof line, f)) {
        if (strncmp(line, "clsf_n_list", 11) == 0) {
            char *p = strchr(line, '=');
            while (p && *p && nlist < MAXSOL) {
                int v;
                p++;
                if (sscanf(p, "%d", &v) == 1 && v >= 1 && v <= nmap) list[nlist++] = v;
                p = strchr(p, ',');
            }
        }
    }
    fclose(f);
    if (nlist == 0) return 2;

    snprintf(rp, sizeof rp, "%s-lc.r-params", stem);
    g = fopen(rp, "w");
    if (!g) return 2;
    fprintf(g, "break_on_warnings_p = false\nreport_mode = \"data\"\nreport_type = \"xref_case\"\n"
               "max_num_xref_class_probs = 100\nclsf_n_list = ");
    for (i = 0; i < nlist; i++) fprintf(g, i ? ", %d" : "%d", map[list[i] - 1]);
    fprintf(g, "\n");
    fclose(g);
    snprintf(out, sizeof out, "%s-lc.rout", stem);
    run_autoclass("-reports", results, searchfn, rp, NULL, out);

    /* the number of rows is the case count of the first report */
    skip = 0;
    for (i = 0; i < nlist; i++) {
        char cd[4300];
        int ncls = mapc[list[i] - 1], pass;
        snprintf(cd, sizeof cd, "%s-lc.case-data-%d", stem, map[list[i] - 1]);
        /* pass 0 counts the rows, pass 1 fills */
        for (pass = 0; pass < 2; pass++) {
            int indata = 0, r = 0;
            f = fopen(cd, "r");
            if (!f) return 2;
            while (fgets(line, sizeof line, f)) {
                char *p, *e;
                long cas;
                if (strncmp(line, "DATA_CASE_TO_CLASS", 18) == 0) { indata = 1; continue; }
                if (!indata) continue;
                cas = strtol(line, &e, 10);
                if (e == line || cas < 1) continue;
                r = (int)cas - 1;
                p = e;
                for (;;) {
                    long c = strtol(p, &e, 10);
                    double pr;
                    if (e == p) break;
                    p = e;
                    pr = strtod(p, &e);
                    if (e == p) break;
                    p = e;
                    if (pass == 1 && c < ncls && r < rows) prob[(skip + c) * (long)rows + r] = pr;
                }
                if (pass == 0 && i == 0 && r + 1 > rows) rows = r + 1;
            }
            fclose(f);
            if (pass == 0) {
                int c, rr;
                for (c = 0; c < ncls; c++)
                    for (rr = 0; rr < rows; rr++) prob[(skip + c) * (long)rows + rr] = 0.0;
            }
        }
        { /* the report leaves out probabilities under 0.001: share the rest out */
            int rr, c;
            for (rr = 0; rr < rows; rr++) {
                double sum = 0;
                for (c = 0; c < ncls; c++) sum += prob[(skip + c) * (long)rows + rr];
                if (sum > 0)
                    for (c = 0; c < ncls; c++) prob[(skip + c) * (long)rows + rr] /= sum;
            }
        }
        skip += ncls;
    }
    return 1;
}

int autoclass_nasa_wrapper(int op, const char *fn1, const char *fn2, const char *fn3, const char *fn4,
                           const char *classID, int *retParam, double *retParam2)
{
    (void)classID;
    switch (op) {
    case 11: return search(fn1, fn2, fn3, fn4, retParam, retParam2);
    case 22: return report(fn1, fn2, fn3, retParam2);
    case 33: return 1;
    default: return 0;
    }
}
