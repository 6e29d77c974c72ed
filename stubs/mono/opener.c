/* Stand-in für Monos Process.Start einer Datei, eines Ordners, mailto: oder einer Adresse (LD_PRELOAD):
   Mono 6.8 (w32process-unix.c, ShellExecuteEx) findet xdg-open, startet es aber nie (ret bleibt FALSE,
   goto done). Diese Bibliothek lässt Monos ersten Startversuch gelingen und führt dabei xdg-open aus. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <ctype.h>
#include <sys/stat.h>
static char lastx[4096];
static const char *strip_cwd(const char *p){ static char cwd[4096]; if(getcwd(cwd,sizeof cwd)){size_t n=strlen(cwd); if(!strncmp(p,cwd,n)&&p[n]=='/') return p+n+1;} return p; }
static int schemey(const char *p){ const char *s=strip_cwd(p); if(!isalpha((unsigned char)s[0])) return 0; int i=1; while(isalnum((unsigned char)s[i])||s[i]=='+'||s[i]=='.'||s[i]=='-') i++; return i>1 && s[i]==':'; }
static int real_stat(const char *p, struct stat *b){ static int(*f)(const char*,struct stat*); if(!f) f=dlsym(RTLD_NEXT,"stat"); return f(p,b); }
static int real_access(const char *p,int m){ static int(*f)(const char*,int); if(!f) f=dlsym(RTLD_NEXT,"access"); return f(p,m); }
/* openable = a dir, or a regular file without x bit */
static int openable(const char *p){ struct stat b; if(real_stat(p,&b)) return 0; if(S_ISDIR(b.st_mode)) return 1; return S_ISREG(b.st_mode) && real_access(p,X_OK)!=0; }
int access(const char *p,int m){
  int r=real_access(p,m);
  if(m==X_OK){ snprintf(lastx,sizeof lastx,"%s",p); if(r!=0 && (schemey(p)||openable(p))) return 0; }
  if(m==R_OK && r!=0 && schemey(p)) return 0;
  return r;
}
int stat(const char *p, struct stat *b){
  int r=real_stat(p,b);
  if(lastx[0] && !strcmp(p,lastx)){ lastx[0]=0;
    if(r!=0 && schemey(p)){ memset(b,0,sizeof *b); b->st_mode=S_IFREG|0755; return 0; }
    if(r==0 && S_ISDIR(b->st_mode)){ b->st_mode=(b->st_mode&~S_IFMT)|S_IFREG; }
  }
  return r;
}
int execve(const char *p, char *const argv[], char *const envp[]){
  static int(*f)(const char*,char*const[],char*const[]); if(!f) f=dlsym(RTLD_NEXT,"execve");
  if(schemey(p)||openable(p)){
    const char *op=getenv("MONO_SHIM_OPENER"); if(!op) op="xdg-open";
    const char *tgt=schemey(p)?strip_cwd(p):p;
    int n=0; while(argv[n]) n++;
    char **nv=calloc(n+2,sizeof *nv); nv[0]=(char*)op; nv[1]=(char*)tgt; for(int i=1;i<n;i++) nv[i+1]=argv[i];
    unsetenv("LD_PRELOAD");
    int c=0; while(envp[c]) c++; char **ne=calloc(c+1,sizeof *ne); int j=0; for(int i=0;i<c;i++) if(strncmp(envp[i],"LD_PRELOAD=",11)) ne[j++]=envp[i];
    environ=ne; execvp(op,nv); return -1;
  }
  return f(p,argv,envp);
}
